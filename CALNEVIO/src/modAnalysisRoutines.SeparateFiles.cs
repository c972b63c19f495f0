/*
 * Supports the analysis run. ReadDataFilesSeparately drives a loop over the analysis files. For
 * each file it sets the lab and country codes and loads the file into the work table, unless the
 * data set is being reused. It then sets up the study, creates per-file MSUSC/MRIS tables when
 * output is kept per file, analyses the rows and writes RIS output through a connection to the
 * session SQLite database. The routines share module-level statics (the m1_ file and organism
 * numbers, the output field arrays, the s_ table names and counters), so call order matters.
 * CheckAntibioticCriteria tests one rule's drug criteria for the current isolate.
 * GetSummaryRowSortVariable builds SQLite sort expressions. AddSaTScanClustersToSummary runs
 * cluster detection and writes each signal into a summary table.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using AMRIE;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using static CALNEVIO.modAnalysisRoutines;

namespace CALNEVIO
{
    using vItem = String;
    using CURRENCY = Decimal;

    using DATE = System.DateTime;
    using BOOLEAN = System.Boolean;
    using INT = System.Int32;
    using DOUBLE = System.Double;
    using SHORT = System.Int16;
    using LONG = System.Int64;
    using System.Data.Common;
    using System.Runtime.Remoting.Services;

    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Returns the database name of the summary row field, and passes back through the ref
        /// arguments the field's type and a sort expression for it. For ordinary fields the sort
        /// expression is the field name itself. For date fields it is a SQLite expression that
        /// buckets the date by the requested interval. The caller must pass a valid index into
        /// m1_AnalysisLabDataFields.
        /// </summary>
        private static string GetSummaryRowSortVariable(int theSummaryRowVariableFieldNum, string theSummaryRowDateInterval, ref string theSummaryRowVariableType, ref string theSummaryRowVariableSort)
        {
            string summaryVariableName = m1_AnalysisLabDataFields[theSummaryRowVariableFieldNum].dbName;
            string summaryVariableType = m1_AnalysisLabDataFields[theSummaryRowVariableFieldNum].dbType;
            // Stays empty when a date field is given an interval other than d, w, m, q or yyyy,
            // because no inner case matches.
            string summaryVariableSortMask = string.Empty;

            switch (summaryVariableName ?? "")
            {
                // Age rows are sorted by the separate age-group field, not by the raw age value.
                case var @case when @case == (CommonFields.Origin.Age ?? ""):
                    {
                        summaryVariableSortMask = CommonFields.Origin.AgeGroup;
                        break;
                    }
                // Admission-date rows are sorted by the hospital-day field, not by the date
                // itself.
                case var case1 when case1 == (CommonFields.Location.DateOfAdmission ?? ""):
                    {
                        summaryVariableSortMask = CommonFields.Specimen.HospitalDay;
                        break;
                    }
                default:
                    {
                        if ((summaryVariableType ?? "") == (FieldTypes.Date_ ?? ""))
                        {
                            switch (theSummaryRowDateInterval ?? "")
                            {
                                case "d":
                                    {
                                        // Daily grouping needs no transform, so the bracket-free
                                        // field name is used directly.
                                        summaryVariableSortMask = summaryVariableName;
                                        break;
                                    }
                                case "w":
                                    {
                                        // Week of the year, counted from 1. The expression takes
                                        // the Julian-day difference between the date and 1 January
                                        // of the same year, divides it by 7 and adds 1, and the
                                        // CAST truncates the result. Example: for 10 January the
                                        // difference is 9, 9/7 is about 1.29, plus 1 gives about
                                        // 2.29, which truncates to week 2.
                                        summaryVariableSortMask = $"CAST(((strftime('%J', [{summaryVariableName}]) - strftime('%J', strftime('%Y-01-01', [{summaryVariableName}]))) / 7) + 1 AS Int)";
                                        break;
                                    }
                                case "m":
                                    {
                                        // Produces a year-month string such as '2021-05', year
                                        // first.
                                        summaryVariableSortMask = $"strftime('%Y-%m', [{summaryVariableName}])";
                                        break;
                                    }
                                case "q":
                                    {
                                        // Concatenates the year with a quarter number from 1 to 4
                                        // taken from the month. For example, a May date in 2021
                                        // gives '2021' || '2' = '20212'. The coalesce calls turn a
                                        // NULL or unparsable date into an empty string instead of
                                        // NULL.
                                        summaryVariableSortMask = $"lower(coalesce(strftime('%Y', [{summaryVariableName}]), '')) || lower(coalesce((CASE WHEN CAST(strftime('%m', [{summaryVariableName}]) AS int) BETWEEN 1 AND 3 THEN 1 WHEN CAST(strftime('%m', [{summaryVariableName}]) AS int) BETWEEN 4 AND 6 THEN 2 WHEN CAST(strftime('%m', [{summaryVariableName}]) AS int) BETWEEN 7 AND 9 THEN 3 WHEN CAST(strftime('%m', [{summaryVariableName}]) AS int) BETWEEN 10 AND 12 THEN 4 ELSE '' END), ''))";
                                        break;
                                    }
                                case "yyyy":
                                    {
                                        summaryVariableSortMask = $"STRFTIME('%Y', [{summaryVariableName}])";
                                        break;
                                    }
                            }
                        }
                        else
                        {
                            // Non-date fields with no special sort field are sorted by their own
                            // values.
                            summaryVariableSortMask = summaryVariableName;
                        }

                        break;
                    }
            }

            string returningString = summaryVariableName;
            // The type and sort expression come back only through the ref parameters; the return
            // value carries just the field name.
            theSummaryRowVariableType = summaryVariableType;
            theSummaryRowVariableSort = summaryVariableSortMask;
            return returningString;
        }


        /// <summary>
        /// Decides whether one antibiotic rule applies to the current isolate and sets
        /// thisRuleApplies. It walks the rule's criteria (1-based, so index 0 is skipped). A
        /// criterion either lists several antibiotic numbers or names a single one. With
        /// useOrOperator false (AND), the first failing drug clears the flag and returns at once.
        /// With OR, the first passing drug sets the flag and returns, unless implicated antibiotics
        /// are being collected, in which case every drug is still checked so all passing ones can
        /// be marked. Passing drugs are marked in a working copy of returnImplicatedAntibiotics,
        /// which is written back only when the loops finish without an early return.
        /// </summary>
        private static void CheckAntibioticCriteria(ref string theCalnevioSection, ref Drug[] theDrugs, ref CurrentDrug[] theCurrentDrugs, ref Criteria[] theDrugCriteria, ref bool useOrOperator, ref bool thisRuleApplies, bool ifRetrieveImplicatedAntibiotics, ref bool[] returnImplicatedAntibiotics, System.Data.IDataReader inputReader, Dictionary<string, object> recordValues)
        {
            // Works on a copy so that the caller's array is not touched until the end of the
            // method.
            bool[] Implicated = Array.Empty<bool>();
            if (ifRetrieveImplicatedAntibiotics)
                Implicated = returnImplicatedAntibiotics.ToArray();

            // Starts false, so a rule with no criteria, or one whose criteria never pass, does not
            // apply.
            thisRuleApplies = false;

            // for the defined antibiotic rule criteria that applies to this column...
            for (int j = 1, loopTo = Conversions.ToInteger(Information.UBound(theDrugCriteria, 1)); j <= loopTo; j++)
            {
                // A ref local, so the criterion is read in place rather than copied out of the
                // array.
                ref Criteria antibioticCriterion = ref theDrugCriteria[j];
                // A UBound above 0 means the 1-based AntibioticNumbers array has at least one
                // entry. In that case the criterion is a list of drugs rather than the single
                // AntibioticNumber.
                if (Information.UBound((Array)antibioticCriterion.AntibioticNumbers, 1) > 0)
                {
                    for (int l = 1, loopTo1 = Conversions.ToInteger(Information.UBound((Array)antibioticCriterion.AntibioticNumbers, 1)); l <= loopTo1; l++)
                    {
                        // An entry of -1 means "any of the current drugs" rather than one specific
                        // antibiotic. That case is counted below instead of being passed to
                        // GetAntibioticResult.
                        int currentAntibioticIndex = Conversions.ToInteger(antibioticCriterion.AntibioticNumbers[l]);
                        bool currentAntibioticMetCriteria = false;
                        if (currentAntibioticIndex == -1)
                        {
                            // Counts the current drugs, in order, whose expert interpretation
                            // matches the comparison type. A drug whose interpretation does not
                            // match is not counted.
                            int k = 0;
                            for (int m = 1, loopTo2 = Conversions.ToInteger(Information.UBound((Array)theCurrentDrugs, 1)); m <= loopTo2; m++)
                            {
                                ref CurrentDrug theDrug = ref theCurrentDrugs[m];

                                // for each potential antibiotic, check its current test interpretation (TestInterpretationExpert)
                                // and see if it meets the criteria of the rule
                                bool bk = default;
                                int comparisonType = theDrugCriteria[j].AntibioticComparisonType;
                                switch (theDrug.TestInterpretationExpert ?? "")
                                {
                                    // A blank interpretation counts only for comparison type 11.
                                    // For any other type it is not counted.
                                    case "":
                                        {
                                            if (comparisonType == 11)
                                            {
                                                k = k + 1;
                                            }
                                            else
                                            {
                                                bk = true;
                                            }

                                            break;
                                        }

                                    case "R":
                                    case "R?":
                                        {
                                            if (comparisonType == 0 || comparisonType == 3 || comparisonType == 10)
                                            {
                                                k = k + 1;
                                            }
                                            else
                                            {
                                                bk = true;
                                            }

                                            break;
                                        }

                                    case "I":
                                    case "I?":
                                    case "SDD":
                                    case "SDD?":
                                        {
                                            if (comparisonType == 1 || comparisonType == 3 || comparisonType == 10)
                                            {
                                                k = k + 1;
                                            }
                                            else
                                            {
                                                bk = true;
                                            }

                                            break;
                                        }

                                    case "S":
                                    case "S?":
                                        {
                                            if (comparisonType == 2 || comparisonType == 4 || comparisonType == 10)
                                            {
                                                k = k + 1;
                                            }
                                            else
                                            {
                                                bk = true;
                                            }

                                            break;
                                        }

                                    case "NS":
                                    case "NS?":
                                        {
                                            if (comparisonType == 3 || comparisonType == 10)
                                            {
                                                k = k + 1;
                                            }
                                            else
                                            {
                                                bk = true;
                                            }

                                            break;
                                        }

                                    case "NR":
                                        {
                                            if (comparisonType == 4 || comparisonType == 10)
                                            {
                                                k = k + 1;
                                            }
                                            else
                                            {
                                                bk = true;
                                            }

                                            break;
                                        }

                                    // case else - do nothing
                                    default:
                                        {
                                            break;
                                        }
                                }

                                // A mismatch is skipped, and later drugs are still counted.
                                if (bk)
                                {
                                    continue;
                                }
                            }

                            // The "any drug" entry passes only when at least three drugs matched.
                            // For example, R, R, blank, R with type 0 gives k = 3, so it passes.
                            currentAntibioticMetCriteria = k >= 3;
                        }
                        else
                        {
                            bool ignored = false;
                            // GetAntibioticResult evaluates criterion j for this one antibiotic
                            // and sets currentAntibioticMetCriteria. Its other ref output is not
                            // used here.
                            GetAntibioticResult(j, theCalnevioSection, currentAntibioticIndex, ref ignored, theDrugs, theCurrentDrugs, theDrugCriteria, ref currentAntibioticMetCriteria, inputReader, recordValues);
                        }

                        // Only real antibiotic indexes are marked. The -1 "any drug" entry has no
                        // slot of its own in the implicated array.
                        if (currentAntibioticMetCriteria && currentAntibioticIndex > -1 && ifRetrieveImplicatedAntibiotics)
                        {
                            Implicated[currentAntibioticIndex] = true;
                        }

                        // AND logic: one failing drug makes the whole rule fail. The early return
                        // leaves returnImplicatedAntibiotics as the caller passed it.
                        if (!useOrOperator)
                        {
                            if (!currentAntibioticMetCriteria)
                            {
                                thisRuleApplies = false;
                                return;
                            }
                            else
                            {
                                if (!thisRuleApplies)
                                {
                                    thisRuleApplies = true;
                                }
                            }
                        }
                        else
                        {
                            // OR logic: a failing drug changes nothing. The rule applies as soon
                            // as one drug passes.
                            if (currentAntibioticMetCriteria)
                            {
                                // we have "OR" logic and the condition was satisfied for this drug
                                if (!thisRuleApplies)
                                {
                                    thisRuleApplies = true;
                                }

                                // When implicated antibiotics are not wanted, the first pass
                                // settles the result, so the remaining criteria are skipped.
                                if (!ifRetrieveImplicatedAntibiotics)
                                {
                                    return;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // otherwise this criterion consists of a single antibiotic

                    // get the antibiotic number
                    INT AntibioticIndex = antibioticCriterion.AntibioticNumber;
                    // GetAntibioticResult's other ref output is not used here, so it goes to a
                    // throwaway local.
                    bool ignored2 = false;
                    bool rulePasses = false;
                    // Same evaluation as the list branch, but for the criterion's single
                    // antibiotic number.
                    GetAntibioticResult(j, theCalnevioSection, AntibioticIndex, ref ignored2, theDrugs, theCurrentDrugs, theDrugCriteria, ref rulePasses, inputReader, recordValues);
                    if (rulePasses && AntibioticIndex > -1 && ifRetrieveImplicatedAntibiotics)
                    {
                        Implicated[AntibioticIndex] = true;
                    }

                    // The AND and OR handling mirrors the list branch above: under AND a failure
                    // returns at once, and under OR a pass may return early.
                    if (!useOrOperator)
                    {
                        if (!rulePasses)
                        {
                            thisRuleApplies = false;
                            return;
                        }
                        else
                        {
                            if (!thisRuleApplies)
                            {
                                thisRuleApplies = true;
                            }
                        }
                    }
                    else
                    {
                        if (rulePasses)
                        {
                            // we have "OR" logic and the condition was satisfied for this drug
                            if (!thisRuleApplies)
                            {
                                thisRuleApplies = true;
                            }

                            if (!ifRetrieveImplicatedAntibiotics)
                            {
                                return;
                            }
                        }
                    }
                }
            }

            // Reached only when no early return happened. It copies the working array back to the
            // caller.
            returnImplicatedAntibiotics = System.Linq.Enumerable.ToArray<bool>((System.Collections.Generic.IEnumerable<bool>)Implicated);
        }

        /// <summary>
        /// Creates the empty per-run SQLite tables for the multi-file summaries: MSUSC for the
        /// susceptibility summary and MRIS for the RIS summary. It works in the session database
        /// under TemporaryFilesPath. DefineOutputDataFields fills the shared m1_OutputFileFields
        /// for each table, so every CreateSQLiteTableDef call must come straight after its own
        /// definition step. The second definition overwrites the first.
        /// </summary>
        private static void CreateMSuscMRisTempFiles()
        {
            int analysisFileNumForNewTable;
            int dummyRef = 0;

            // With a single combined output, every file writes into the tables numbered 1. With
            // separate per-file output, the file's iteration number is used, so each file gets its
            // own tables.
            if (!Globals.Analysis.SeparateFileUser)
            {
                analysisFileNumForNewTable = 1;
            }
            else
            {
                analysisFileNumForNewTable = m1_AnalysisFileIterationNumber;
            }

            string tableName;
            if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary)
            {
                string txt = "MSUSC";
                // AdjustOutputRecordsetName builds the table name from the base name, the file
                // number and the current organism iteration. The name is kept in
                // s_multiSuscTableName for later writers.
                tableName = AdjustOutputRecordsetName(ref txt, ref analysisFileNumForNewTable, ref m1_OrganismIterationNumber);

                s_multiSuscTableName = tableName;

                INT dummy1_2 = 0;
                string dummy3 = "";
                DATE dummy4_5 = DATE.MinValue;
                DATE dummy6_7 = DATE.MinValue;
                // The final argument true and the dummy locals are passed to satisfy the ref
                // signature. The count returned in dummyRef is kept below as the number of
                // analysis antibiotics.
                modReports.DefineOutputDataFields(ref tableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref dummyRef, ref m1_ProfileDrugsTotalCurrent, ref dummy1_2, ref dummy3, ref dummy4_5, ref dummy6_7, true);

                // Both the full and the truncated antibiotic counts start out equal to the number
                // of defined output fields returned above.
                s_numAnalysisAntibiotics = dummyRef;
                s_numAnalysisAntibioticsTruncated = dummyRef;

                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, tableName, m1_OutputFileFields);
            }
            // && binds tighter than ||. MRIS is therefore created for a susceptibility summary
            // only when MultiSuscAndRis is set, and it is always created for the
            // RIS-and-distributions study.
            if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary && Globals.Analysis.MultiSuscAndRis || Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions)
            {
                string txt = "MRIS";
                tableName = AdjustOutputRecordsetName(ref txt, ref analysisFileNumForNewTable, ref m1_OrganismIterationNumber);
                s_multiRisTableName = tableName;

                int outputFileFieldsIndex = 0;
                INT dummy1 = 0;
                string dummy3 = "";
                DATE dummy4_5 = DATE.MinValue;
                DATE dummy6_7 = DATE.MinValue;
                // Redefines m1_OutputFileFields for the MRIS layout, replacing the MSUSC
                // definition that was used just above.
                modReports.DefineOutputDataFields(ref tableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref outputFileFieldsIndex, ref m1_ProfileDrugsTotalCurrent, ref dummy1, ref dummy3, ref dummy4_5, ref dummy6_7, true);

                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, tableName, m1_OutputFileFields);
            }
        }

        /// <summary>
        /// Sets s_fileLabCode and s_fileCountryCode for the file now being analysed. Multi-file
        /// studies take the codes from the file name. All other studies take them from the global
        /// laboratory settings.
        /// </summary>
        private static void GetFileCountryAndLab(string theFileName)
        {
            // InStr is 1-based and returns 0 when the name has no dot.
            int startPos = Strings.InStr(theFileName, ".", Microsoft.VisualBasic.CompareMethod.Binary);

            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        // The lab code is the (up to) three characters after the first dot,
                        // upper-cased. For example, "XYZ.abc" has the dot at position 4 and gives
                        // "ABC".
                        if (startPos != 0)
                            s_fileLabCode = Strings.Mid(theFileName.TrimEnd(), startPos + 1, 3).NullSafeUpperInvariant();
                        else
                            s_fileLabCode = string.Empty;

                        // in a datafile name, the country code can only be at most 3 characters long (to total 11 including a possible dot separator and the 3-digit lab code)
                        if (startPos >= 4)
                            s_fileCountryCode = Strings.Mid(theFileName, startPos - 3, 3).NullSafeUpperInvariant();
                        else
                            s_fileCountryCode = string.Empty;
                        break;
                    }

                default:
                    {
                        s_fileCountryCode = Globals.Laboratory.CountryCode;
                        s_fileLabCode = Globals.Laboratory.LaboratoryCode;

                        break;
                    }
            }
        }

        /// <summary>
        /// Analyses each entry of Globals.s_analysisFiles (1-based) in turn. The loop variable is
        /// the shared m1_AnalysisFileNumber, which other routines read to name tables and index
        /// per-file counts. When ifSameAnalysisDataSet is true, the data already loaded is reused
        /// and no file is opened. A failed study setup cancels the analysis and returns without
        /// reporting totals. A cancel during analysis breaks out of the loop.
        /// </summary>
        private static void ReadDataFilesSeparately(int analysisAsciiDataFileHandle, string theOrganismCodeString, ref DataField[] theRawDataFileFields, bool ifSameAnalysisDataSet)
        {
            // The running totals are cleared once per call. They are cleared again per file only
            // when output is kept per file.
            s_iterationCountTotal = 0L;
            s_iterationCountOrg = 0L;
            s_iterationCountOrgSelection = 0L;

            if (!ifSameAnalysisDataSet)
            {
                // Sized UBound + 1 so that the counts can be indexed by the 1-based file number.
                // The array is kept when the same data set is reused, so the counts from the
                // earlier read still decide whether RIS output is written.
                s_thisFileCountOrgSelection = new long[Conversions.ToInteger(Information.UBound((Array)Globals.s_analysisFiles, 1)) + 1];
            }

            s_thisFileCountPatientSelection = new long[Conversions.ToInteger(Information.UBound((Array)Globals.s_analysisFiles, 1)) + 1];

            int loopTo = Conversions.ToInteger(Information.UBound((Array)Globals.s_analysisFiles, 1));
            for (m1_AnalysisFileNumber = 1; m1_AnalysisFileNumber <= loopTo; m1_AnalysisFileNumber++)
            {
                m1_AnalysisFileIterationNumber = m1_AnalysisFileNumber;

                // A cancel left over from an earlier file is cleared only when messages are shown.
                // Otherwise a cancel set earlier stays in force.
                if (m1_DisplayMessages)
                {
                    Globals.CancelAnalysis = false;
                }

                // 2014-Mar-01 added; used to be determined outside the loop...
                s_currentAnalysisFilename = Globals.s_analysisFiles[m1_AnalysisFileNumber];
                GetFileCountryAndLab(s_currentAnalysisFilename.FileName);

                bool analysisDataFileOpened;
                if (!ifSameAnalysisDataSet)
                {
                    string fileDirectory = Globals.s_analysisFiles[m1_AnalysisFileNumber].FilePath;
                    string fileName = s_currentAnalysisFilename.FileName;
                    // Opens the file and fills the field list, the handle and s_dataFileFormat.
                    // Only when the open succeeds is a new work table built, the field positions
                    // located and the records read. Those steps depend on that order.
                    if (AnalysisDataFileOpen(ref theRawDataFileFields, ref analysisAsciiDataFileHandle, ref fileDirectory, ref fileName, ref s_dataFileFormat))
                    {
                        StudyDataTable = MakeAnalysisWorkRecordset();
                        FindDataFileFields(ref theRawDataFileFields);
                        ReadDataRecords(ref theOrganismCodeString);
                        analysisDataFileOpened = true;
                    }
                    else
                    {
                        analysisDataFileOpened = false;
                    }
                }
                else
                {
                    analysisDataFileOpened = true;
                }

                if (analysisDataFileOpened)
                {
                    // SetupStudy must run after the data is loaded and before any tables are
                    // created or any rows analysed.
                    if (!SetupStudy())
                    {
                        Globals.CancelAnalysis = true;
                        return;
                    }
                    else
                    {
                        if (Globals.Analysis.SeparateFileUser)
                        {
                            // Creates this file's MSUSC/MRIS tables, named from
                            // m1_AnalysisFileIterationNumber, and restarts the counters so the
                            // totals describe this file alone.
                            CreateMSuscMRisTempFiles();
                            s_iterationCountTotal = 0L;
                            s_iterationCountOrg = 0L;
                            s_iterationCountOrgSelection = 0L;
                        }

                        AnalyzeTempFile();

                        // Stops before writing any output for a file whose analysis was cancelled.
                        if (Globals.CancelAnalysis) break;

                        // A fresh connection to the session database is opened for each file and
                        // disposed at the end of the block.
                        using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
                        {
                            string blankRef1 = string.Empty;
                            string blankRef3 = string.Empty;
                            connection.Open();

                            if (Globals.Analysis.SeparateFileUser)
                            {
                                if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary || Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions)
                                {
                                    if (s_thisFileCountOrgSelection[m1_AnalysisFileNumber] > 0)
                                    {
                                        // RIS output is written only when this file had at least
                                        // one selected organism record. blankRef1 is passed for
                                        // two ref arguments, so those two refer to the same
                                        // variable.
                                        RisAnalysisRoutines.RisOut(connection, string.Empty, ref blankRef1, ref blankRef1, ref blankRef3);
                                    }
                                }

                                // With per-file output, each file's study is closed and printed
                                // here, inside the loop.
                                AnalysisOutputRoutines.CloseStudy();
                                AnalysisOutputRoutines.PrintStudy(new DateTime(), "", false, new DateTime(), new DateTime(), false);
                            }
                            else if (s_thisFileCountOrgSelection[m1_AnalysisFileNumber] > 0)
                            {
                                RisAnalysisRoutines.RisOut(connection, string.Empty, ref blankRef1, ref blankRef1, ref blankRef3);
                            }

                        }
                    }
                }

                if (Globals.CancelAnalysis) break;
                // Reports totals after each file, including a file that failed to open.
                PrintAnalysisFinalTotals(true, s_iterationCountTotal);
            }
        }

        /// <summary>
        /// Looks up a keyed entry in a Visual Basic Collection and returns it as an int. A missing
        /// key gives 0, which the 1-based column indexes elsewhere never use.
        /// </summary>
        private static int GetTextColumnIndex(Microsoft.VisualBasic.Collection theCollection, string theItem)
        {
            if (theCollection.Contains(theItem))
            {
                return Convert.ToInt32(theCollection[theItem]);
            }
            else
            {
                return 0;
            }
        }

        private static void PrintAnalysisFinalTotals(bool analyzingData, long theIterationCountTotal)
        {
            // Raises ReportCompletion only if a handler is attached; otherwise nothing happens.
            ReportCompletion?.Invoke(analyzingData, theIterationCountTotal);
        }

        /// <summary>
        /// Creates the cluster-alert details table, then runs cluster detection with
        /// SaTScanCreateFilesAndRun, which fills the cluster and signal arrays. It then writes each
        /// signal's cluster details into matching rows of summaryPlusClustersTableName. The
        /// UPDATE's WHERE clause is built from the study type and the three summary row variables.
        /// For each row variable, -1 means a resistance-profile column, 0 means unused, and any
        /// other value means the next CODEn column.
        /// </summary>
        private static void AddSaTScanClustersToSummary(SQLiteConnection connection, string summaryPlusClustersTableName)
        {
            SaTScanCluster[] reportLineClusters = Array.Empty<SaTScanCluster>();
            SaTScanSignal[] reportLineSignals = Array.Empty<SaTScanSignal>();

            string txt = "ClusterAlertDetails";
            // The details table name uses the current file and organism iteration numbers, so it
            // matches the other tables of this run.
            ClusterAlertsDetailsTableName = AdjustOutputRecordsetName(ref txt, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);

            int dummyRef = 0;
            int dummy1 = 0;
            string dummy3 = string.Empty;
            DATE dummy4_5 = DATE.MinValue;
            DATE dummy6_7 = DATE.MinValue;
            modReports.DefineOutputDataFields(ref ClusterAlertsDetailsTableName, ref m1_AnalysisLabDataFields,
                ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo,
                ref m1_SummaryColumnHeadings, ref dummyRef, ref m1_ProfileDrugsTotalCurrent,
                ref dummy1, ref dummy3, ref dummy4_5, ref dummy6_7, true);

            SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, ClusterAlertsDetailsTableName, m1_OutputFileFields);
            // The stored field list leaves out the row-index field; the table itself was created
            // from the full list.
            ClusterAlertsDetailsFields = RemoveRowIndexField(m1_OutputFileFields);

            int geographicFileType = Globals.s_analysisClusterDetectionOptions.GeoFileType;
            // The geographic file is treated as used only when GeoFileType equals 2. Both values
            // are passed by ref, so the run may change them.
            bool geoFileUsed = geographicFileType == 2;
            var geoFileNumberToZipCodes = new Dictionary<string, Dictionary<string, HashSet<string>>>();
            modSatScanRoutines.SaTScanCreateFilesAndRun(ref reportLineClusters, ref reportLineSignals, connection, ClusterAlertsDetailsTableName, ClusterAlertsDetailsFields, ref geographicFileType, ref geoFileUsed, ref geoFileNumberToZipCodes);

            if (!Globals.CancelAnalysis)
            {
                // restore the signal locations from the SaTScan formatting
                int reportLineSortIndex;

                // Signals are 1-based; index 0 is skipped. The loop runs to Count - 1, which is
                // the last index.
                for (reportLineSortIndex = 1; reportLineSortIndex <= reportLineSignals.Count() - 1; reportLineSortIndex++)
                {
                    reportLineSignals[reportLineSortIndex].Location = modSatScanRoutines.ReverseSaTScanLocationFormatting(reportLineSignals[reportLineSortIndex].Location);
                }

                // update the summary table with the cluster details
                string statementFormat =
                    $"UPDATE [{summaryPlusClustersTableName}] SET " +
                      "[REPORTNAME] = @reportName, " +
                      "[MACRONAME] = @macroName, " +
                      "[CLUSTNUM] = @clustNum, " +
                      "[STARTDATE] = @startDate, " +
                      "[ENDDATE] = @endDate, " +
                      "[CLUSTDATES] = @clustDates, " +
                      "[OBSLOC] = @obsLoc, " +
                      "[EXPLOC] = @expLoc, " +
                      "[PVALUE] = @pValue, " +
                      "[REC_INTERV] = @recInt WHERE ";

                // Maps each parameter name to its position. Positions for the WHERE parameters are
                // appended with the current Count, so they run on from 10 in the order the
                // conditions are added.
                var sqlParameterNumbers = new Dictionary<String, int>()
                {
                    {"@reportName", 0 },
                    {"@macroName", 1 },
                    {"@clustNum", 2 },
                    {"@startDate", 3 },
                    {"@endDate", 4 },
                    {"@clustDates", 5 },
                    {"@obsLoc", 6 },
                    {"@expLoc", 7 },
                    {"@pValue", 8 },
                    {"@recInt", 9 }
                };

                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            int summaryColumnNumber = 1;

                            // Resistance-profile studies always match on the organism, and each
                            // active row variable adds an AND condition.
                            statementFormat += " [ORGANISMS] = @orgs";
                            sqlParameterNumbers.Add("@orgs", sqlParameterNumbers.Count);

                            // column one in the matrix
                            if (m1_AnalysisSummaryRowVariable1 == -1)
                            {
                                // A profile column is compared with its blank value replaced by
                                // @susceptible, so rows with an empty profile match the
                                // susceptible label. Because Dictionary.Add throws on a duplicate
                                // key, only one of the three row variables can be -1.
                                statementFormat += $" AND (CASE TRIM([{CommonFields.ResistanceProfiles.Profile}]) WHEN '' THEN @susceptible ELSE [{CommonFields.ResistanceProfiles.Profile}] END) = @profile";
                                sqlParameterNumbers.Add("@susceptible", sqlParameterNumbers.Count);
                                sqlParameterNumbers.Add("@profile", sqlParameterNumbers.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable1 != 0)
                            {
                                // Non-profile row variables are matched on CODE1, CODE2 and so on,
                                // numbered in the order the active variables appear, with
                                // variables equal to 0 skipped.
                                statementFormat += $" AND [CODE{summaryColumnNumber}] = @var{summaryColumnNumber}";
                                sqlParameterNumbers.Add($"@var{summaryColumnNumber}", sqlParameterNumbers.Count);
                                summaryColumnNumber++;
                            }

                            // column two in the matrix
                            if (m1_AnalysisSummaryRowVariable2 == -1)
                            {
                                statementFormat += $" AND (CASE TRIM([{CommonFields.ResistanceProfiles.Profile}]) WHEN '' THEN @susceptible ELSE [{CommonFields.ResistanceProfiles.Profile}] END) = @profile";
                                sqlParameterNumbers.Add("@susceptible", sqlParameterNumbers.Count);
                                sqlParameterNumbers.Add("@profile", sqlParameterNumbers.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable2 != 0)
                            {
                                statementFormat += $" AND [CODE{summaryColumnNumber}] = @var{summaryColumnNumber}";
                                sqlParameterNumbers.Add($"@var{summaryColumnNumber}", sqlParameterNumbers.Count);
                                summaryColumnNumber++;
                            }

                            // column three in the matrix
                            if (m1_AnalysisSummaryRowVariable3 == -1)
                            {
                                statementFormat += $" AND (CASE TRIM([{CommonFields.ResistanceProfiles.Profile}]) WHEN '' THEN @susceptible ELSE [{CommonFields.ResistanceProfiles.Profile}] END) = @profile";
                                sqlParameterNumbers.Add("@susceptible", sqlParameterNumbers.Count);
                                sqlParameterNumbers.Add("@profile", sqlParameterNumbers.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable3 != 0)
                            {
                                statementFormat += $" AND [CODE{summaryColumnNumber}] = @var{summaryColumnNumber}";
                                sqlParameterNumbers.Add($"@var{summaryColumnNumber}", sqlParameterNumbers.Count);
                                summaryColumnNumber++;
                            }

                            break;
                        }
                    case (AnalysisStudyTypes.SpaceTimeClustering or AnalysisStudyTypes.SpaceTimePermutation):
                        {
                            int a1col = 1;
                            statementFormat += " 1 = 1";

                            if (m1_AnalysisSummaryRowVariable1 == -1)
                            {
                                // Space-time studies have no organism condition, so an always-true
                                // condition follows WHERE and each row variable adds an AND.
                                statementFormat += $" AND (CASE TRIM([{CommonFields.ResistanceProfiles.Profile}]) WHEN '' THEN @susceptible ELSE [{CommonFields.ResistanceProfiles.Profile}] END) = @profile";
                                sqlParameterNumbers.Add("@susceptible", sqlParameterNumbers.Count);
                                sqlParameterNumbers.Add("@profile", sqlParameterNumbers.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable1 != 0)
                            {
                                // a1col numbers the CODEn columns in the same way
                                // summaryColumnNumber does in the resistance-profile branch.
                                statementFormat += $" AND [CODE{a1col}] = @var{a1col}";
                                sqlParameterNumbers.Add($"@var{a1col}", sqlParameterNumbers.Count);
                                a1col++;
                            }

                            if (m1_AnalysisSummaryRowVariable2 == -1)
                            {
                                statementFormat += $" AND (CASE TRIM([{CommonFields.ResistanceProfiles.Profile}]) WHEN '' THEN @susceptible ELSE [{CommonFields.ResistanceProfiles.Profile}] END) = @profile";
                                sqlParameterNumbers.Add("@susceptible", sqlParameterNumbers.Count);
                                sqlParameterNumbers.Add("@profile", sqlParameterNumbers.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable2 != 0)
                            {
                                statementFormat += $" AND [CODE{a1col}] = @var{a1col}";
                                sqlParameterNumbers.Add($"@var{a1col}", sqlParameterNumbers.Count);
                                a1col++;
                            }

                            if (m1_AnalysisSummaryRowVariable3 == -1)
                            {
                                statementFormat += $" AND (CASE TRIM([{CommonFields.ResistanceProfiles.Profile}]) WHEN '' THEN @susceptible ELSE [{CommonFields.ResistanceProfiles.Profile}] END) = @profile";
                                sqlParameterNumbers.Add("@susceptible", sqlParameterNumbers.Count);
                                sqlParameterNumbers.Add("@profile", sqlParameterNumbers.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable3 != 0)
                            {
                                statementFormat += $" AND [CODE{a1col}] = @var{a1col}";
                                sqlParameterNumbers.Add($"@var{a1col}", sqlParameterNumbers.Count);
                                a1col++;
                            }

                            break;
                        }
                }

                // Built once and prepared once, then reused for every signal inside one
                // transaction.
                using var statement = new SQLiteCommand(statementFormat, connection);

                // Parameters are added in the order of their mapped positions, so the positional
                // index of each one matches sqlParameterNumbers.
                foreach (var pair in sqlParameterNumbers.OrderBy<KeyValuePair<string, Int32>, Int32>(k => k.Value))
                    statement.Parameters.Add(new SQLiteParameter(pair.Key));
                statement.Prepare();

                using SQLiteTransaction transaction = connection.BeginTransaction();
                // Signals are 1-based, and each one updates the summary rows that match its
                // location values.
                for (int j = 1; j <= Information.UBound(reportLineSignals, 1); j++)
                {
                    var reportLineRecord = reportLineSignals[j];
                    AddParameterByName(statement, "@reportName", sqlParameterNumbers, Globals.Analysis.ReportName);
                    AddParameterByName(statement, "@macroName", sqlParameterNumbers, Globals.Analysis.MacroName);
                    AddParameterByName(statement, "@clustNum", sqlParameterNumbers, reportLineRecord.ClusterNum);
                    // ClusterNum is used directly as an index into reportLineClusters. That array
                    // must therefore hold an entry at every cluster number a signal refers to.
                    AddParameterByName(statement, "@startDate", sqlParameterNumbers, reportLineClusters[reportLineRecord.ClusterNum].TimeFrameStart);
                    AddParameterByName(statement, "@endDate", sqlParameterNumbers, reportLineClusters[reportLineRecord.ClusterNum].TimeFrameEnd);

                    // A one-day cluster is written as a single d-MMM-yyyy date. Otherwise the
                    // start and end dates are joined with ':'.
                    if (reportLineClusters[reportLineRecord.ClusterNum].TimeFrameStart == reportLineClusters[reportLineRecord.ClusterNum].TimeFrameEnd)
                    {
                        AddParameterByName(statement, "@clustDates", sqlParameterNumbers, reportLineClusters[reportLineRecord.ClusterNum].TimeFrameStart.ToInvarientString("d-MMM-yyyy"));
                    }
                    else
                    {
                        AddParameterByName(statement, "@clustDates", sqlParameterNumbers, reportLineClusters[reportLineRecord.ClusterNum].TimeFrameStart.ToInvarientString("d-MMM-yyyy") + ":" + reportLineClusters[reportLineRecord.ClusterNum].TimeFrameEnd.ToInvarientString("d-MMM-yyyy"));
                    }

                    AddParameterByName(statement, "@obsLoc", sqlParameterNumbers, reportLineRecord.ObservedCasesLocation);
                    AddParameterByName(statement, "@expLoc", sqlParameterNumbers, reportLineRecord.ExpectedCasesLocation);
                    AddParameterByName(statement, "@pValue", sqlParameterNumbers, reportLineRecord.pvalue);
                    AddParameterByName(statement, "@recInt", sqlParameterNumbers, reportLineRecord.RecurrenceInterval);

                    int k = 1;

                    // Location holds colon-separated values in the restored form. For resistance
                    // profiles, element 0 is the organism and elements 1 to 3 belong to row
                    // variables 1 to 3. For space-time studies, elements 0 to 2 belong to row
                    // variables 1 to 3.
                    string[] reportLineElements = reportLineRecord.Location.Split(':');
                    switch (Globals.Analysis.Study)
                    {
                        case AnalysisStudyTypes.ResistanceProfiles:
                            {
                                AddParameterByName(statement, "@orgs", sqlParameterNumbers, reportLineElements[0]);

                                if (m1_AnalysisSummaryRowVariable1 == -1)
                                {
                                    // The same susceptible label used in the location values
                                    // replaces a blank profile in the WHERE comparison.
                                    AddParameterByName(statement, "@susceptible", sqlParameterNumbers, modSatScanRoutines.SaTScanSusceptibleValue);
                                    AddParameterByName(statement, "@profile", sqlParameterNumbers, reportLineElements[1]);
                                }
                                else if (m1_AnalysisSummaryRowVariable1 != 0)
                                {
                                    // k tracks the next CODEn parameter, mirroring the numbering
                                    // used when the WHERE clause was built.
                                    AddParameterByName(statement, "@var" + k, sqlParameterNumbers, reportLineElements[1]);
                                    k++;
                                }

                                if (m1_AnalysisSummaryRowVariable2 == -1)
                                {
                                    AddParameterByName(statement, "@susceptible", sqlParameterNumbers, modSatScanRoutines.SaTScanSusceptibleValue);
                                    AddParameterByName(statement, "@profile", sqlParameterNumbers, reportLineElements[2]);
                                }
                                else if (m1_AnalysisSummaryRowVariable2 != 0)
                                {
                                    AddParameterByName(statement, "@var" + k, sqlParameterNumbers, reportLineElements[2]);
                                    k++;
                                }

                                if (m1_AnalysisSummaryRowVariable3 == -1)
                                {
                                    AddParameterByName(statement, "@susceptible", sqlParameterNumbers, modSatScanRoutines.SaTScanSusceptibleValue);
                                    AddParameterByName(statement, "@profile", sqlParameterNumbers, reportLineElements[3]);
                                }
                                else if (m1_AnalysisSummaryRowVariable3 != 0)
                                {
                                    AddParameterByName(statement, "@var" + k, sqlParameterNumbers, reportLineElements[3]);
                                    k++;
                                }

                                break;
                            }
                        case (AnalysisStudyTypes.SpaceTimeClustering or AnalysisStudyTypes.SpaceTimePermutation):
                            {
                                // The element index follows the variable's position (1, 2 or 3),
                                // not k. A variable equal to 0 therefore still uses up its element
                                // slot.
                                if (m1_AnalysisSummaryRowVariable1 == -1)
                                {
                                    AddParameterByName(statement, "@susceptible", sqlParameterNumbers, modSatScanRoutines.SaTScanSusceptibleValue);
                                    AddParameterByName(statement, "@profile", sqlParameterNumbers, reportLineElements[0]);
                                }
                                else if (m1_AnalysisSummaryRowVariable1 != 0)
                                {
                                    AddParameterByName(statement, "@var" + k, sqlParameterNumbers, reportLineElements[0]);
                                    k++;
                                }

                                if (m1_AnalysisSummaryRowVariable2 == -1)
                                {
                                    AddParameterByName(statement, "@susceptible", sqlParameterNumbers, modSatScanRoutines.SaTScanSusceptibleValue);
                                    AddParameterByName(statement, "@profile", sqlParameterNumbers, reportLineElements[1]);
                                }
                                else if (m1_AnalysisSummaryRowVariable2 != 0)
                                {
                                    AddParameterByName(statement, "@var" + k, sqlParameterNumbers, reportLineElements[1]);
                                    k++;
                                }

                                if (m1_AnalysisSummaryRowVariable3 == -1)
                                {
                                    AddParameterByName(statement, "@susceptible", sqlParameterNumbers, modSatScanRoutines.SaTScanSusceptibleValue);
                                    AddParameterByName(statement, "@profile", sqlParameterNumbers, reportLineElements[2]);
                                }
                                else if (m1_AnalysisSummaryRowVariable3 != 0)
                                {
                                    AddParameterByName(statement, "@var" + k, sqlParameterNumbers, reportLineElements[2]);
                                    k++;
                                }

                                break;
                            }
                    }

                    // Updates every summary row matching this signal. Zero matching rows is not an
                    // error.
                    statement.ExecuteNonQuery();
                }

                // All updates are committed together. If an exception occurs first, the
                // transaction is disposed without a commit and its updates are rolled back.
                transaction.Commit();
            }
        }
    }
}
