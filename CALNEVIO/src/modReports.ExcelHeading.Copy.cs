/*
 * Writes the descriptive heading block at the top of an analysis report worksheet, and works out
 * which columns of a SQLite results table actually hold values. ExcelOutputHeading reads the
 * laboratory, the analysis files, the options, the screening criteria and the drug lists from
 * Globals. It then writes one text row at a time through modExcelRoutines.ExcelSaveText, sharing
 * the row counter by reference with both that routine and the caller, and ends with lines specific
 * to the study type. FindEmptyColumns matches the open reader's column names against
 * DatabaseFields and tests each flagged column with batched UNION ALL count queries. It fills
 * ColumnHasData and reports whether any column marked HIDDEN holds data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Text;
using CALNEVIO.Drawing;
using static TorroTec.TorroTec_Resources.Resources;
using TorroTec.TorroTec_Resources;
using OfficeOpenXml;
using OfficeOpenXml.Drawing.Chart;
using OfficeOpenXml.Style;
using System.Data.SQLite;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modReports
    {
        /// <summary>
        /// Always returns true, since the only return is at the end. Of the ref parameters, only
        /// TheCurrentRow is changed here, and it is left one row past the heading. AnalysisPart
        /// matters only to the RIS and isolate listing branches, and the percentage, graph and
        /// regression arguments are read only by their own study type. A CallingRoutine of "ENTRY"
        /// skips the list of data files.
        /// </summary>
        public static bool ExcelOutputHeading(ref ExcelWorksheet TheWorksheet, ref int TheCurrentRow, ref int AnalysisPart, ref string TheOutputOrganism, ref float ThePerctRes, ref float ThePerctInt, ref float ThePerctSDD, ref float ThePerctSusc, ref float ThePerctUnk, ref float ThePerctNonSusc, ref string[] TheProfileAbxHeadings, ref int TheNumIsolates, ref int TheGraphTot, ref int TheRegressTot, ref float TheBETA0, ref float TheBETA1, ref float TheRegressionR, ref string CallingRoutine)
        {

            // the worksheet is already open and floating around - just write stuff to it

            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, Globals.Laboratory.LaboratoryName, false, false, 16);
            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TheOutputOrganism, false, true, 0);
            StringBuilder dataFilesSB;
            if (CallingRoutine != "ENTRY")
            {
                // list analysis file names

                dataFilesSB = new StringBuilder($"{Resources.DataFiles} = ");
                // The file array is read from index 1 (index 0 is skipped) and capped at 20 names.
                // With 25 files, loopTo is 20, and each name is followed by ", " because i never
                // reaches 25, so the text ends "..., ...". With 3 files, commas follow only the
                // first two names. With an upper bound of 0 the line is just the label.
                int loopTo = Math.Min(Information.UBound(Globals.s_analysisFiles, 1), 20);
                for (int i = 1; i <= loopTo; i++)
                {
                    dataFilesSB.Append(Globals.s_analysisFiles[i].FileName);
                    // The comma test compares against the real upper bound, not the capped loopTo,
                    // so a separator is still added after the 20th name when more files exist.
                    if (i != Information.UBound(Globals.s_analysisFiles, 1))
                        dataFilesSB.Append(", ");
                    if (i == 20)
                        dataFilesSB.Append("...");
                }

                // The file list is written as one text row, however many names it holds.
                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, dataFilesSB.ToString(), false, false, 0);
            }

            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, $"{Resources.NumberOfIsolates} = {TheNumIsolates}", false, false, 0);
            // A non-zero duplicate unit mode adds a blank row and then one line naming the
            // de-duplication rule. Any mode other than the two listed writes an empty string on
            // that row.
            if ((int)Globals.s_analysisOptions.AnalysisDuplicateUnit != 0)
            {
                TheCurrentRow += 1;

                string unitString;
                switch (Globals.s_analysisOptions.AnalysisDuplicateUnit)
                {
                    case AnalysisOptions.AnalysisDuplicateUnitModes.ByPatient:
                        {
                            unitString = Resources.OnePerPatient;
                            break;
                        }
                    case AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype:
                        {
                            unitString = Resources.OnePerEpisode_strain;
                            break;
                        }

                    default:
                        {
                            unitString = string.Empty;
                            break;
                        }
                }

                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, unitString, false, false, 0);
            }
            // One extra line is written only when expert interpretation rules are turned on.
            if (Globals.s_analysisOptions.UseExpertInterpretations)
            {
                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, Resources.UseSpecialInterpretationRules, false, false, 0);
            }

            // Screening criteria

            if (Information.UBound(Globals.s_criteria, 1) != 0 || Information.UBound(Globals.s_drugCriteriaAbridged, 1) != 0)
            {
                // The "at least one of the following" line appears only when there is at least one
                // criterion of either kind and OrCriteria is set, and it has a blank row on each
                // side. In AND mode the criteria are listed with no header.
                if (Globals.Analysis.OrCriteria)
                {
                    TheCurrentRow = TheCurrentRow + 1;
                    modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, Resources.IsolatesSatisfyAtLeastOneOfTheFollowingCriteria, false, false, 0);
                    TheCurrentRow += 1;
                }
            }

            // General screening criteria, from index 1. A VariableFieldNumber of -1 marks a
            // hospital day criterion, and any other value indexes s_labDataFields for the field's
            // translated description.
            int loopTo1 = Information.UBound(Globals.s_criteria, 1);
            for (int i = 1; i <= loopTo1; i++)
            {
                Criteria thisCriterion = Globals.s_criteria[i];
                string todisplay;
                if (thisCriterion.VariableFieldNumber == -1)
                {
                    todisplay = $"{Resources.HospitalDay} = {thisCriterion.DisplayText}";
                }
                else
                {
                    todisplay = $"{DynamicTranslator.DataField(Globals.s_labDataFields[thisCriterion.VariableFieldNumber].Description)} = ";
                    // Text fields add the criterion's display text and Date_ fields add a start :
                    // end range. Fields of any other type leave just "Description = " with nothing
                    // after it.
                    if (Globals.s_labDataFields[thisCriterion.VariableFieldNumber].dbType == TorroTec.FieldTypes.Text)
                    {
                        todisplay += thisCriterion.DisplayText;
                    }
                    else if (Globals.s_labDataFields[thisCriterion.VariableFieldNumber].dbType == TorroTec.FieldTypes.Date_)
                    {
                        // The "d" format is the current culture's short date pattern, so the range
                        // follows the machine's regional settings.
                        todisplay += $"{thisCriterion.StartDate:d} : {thisCriterion.EndDate:d}";
                    }
                }

                // An excluding criterion is still listed, with the localized Exclude word in
                // brackets after it.
                if (thisCriterion.ExcludeIsolate)
                {
                    todisplay += $"   ({Resources.Exclude})";
                }

                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, todisplay, false, false, 0);
            }

            // Antibiotic criteria, from index 1, shown as the drug name from s_labDrugs followed
            // by the criterion's display text, for example a name followed by a result condition.
            int loopTo2 = Information.UBound(Globals.s_drugCriteriaAbridged, 1);
            for (int i = 1; i <= loopTo2; i++)
            {
                Criteria thisCriterion = Globals.s_drugCriteriaAbridged[i];
                string todisplay = $"{Globals.s_labDrugs[thisCriterion.AntibioticNumber].DrugName} {thisCriterion.DisplayText}";

                if (thisCriterion.ExcludeIsolate)
                {
                    todisplay += $"   ({Resources.Exclude})";
                }

                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, todisplay, false, false, 0);
            }


            // note: the AnalysisPart element will only have a non-zero value
            // if the route is AnalysisStudy.RIS or Scatterplot and the Worksheet
            // being written is the -RIS- or -GRAPH- worksheet

            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                    {
                        // RIS percentages are written only for part 2, as six rows of "%label =
                        // value" using the float's default formatting.
                        if (AnalysisPart == 2)
                        {
                            var percentResistant = $"  %{Resources.Resistant} = {ThePerctRes}";
                            var percentIntermediate = $"  %{Resources.Intermediate} = {ThePerctInt}";
                            var percentSDD = $"  %{Resources.SusceptibleDoseDependent} = {ThePerctSDD}";
                            var percentSusceptible = $"  %{Resources.Susceptible} = {ThePerctSusc}";
                            var percentUnknown = $"  %{Resources.Unknown} = {ThePerctUnk}";
                            var percentNonSusceptible = $"  %{Resources.NonSusceptible} = {ThePerctNonSusc}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, percentResistant, false, false, 0);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, percentIntermediate, false, false, 0);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, percentSDD, false, false, 0);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, percentSusceptible, false, false, 0);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, percentUnknown, false, false, 0);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, percentNonSusceptible, false, false, 0);
                        }

                        break;
                    }

                // A pattern case with a when guard lets both scatterplot study types share one
                // branch.
                case var @case when @case == AnalysisStudyTypes.ScatterplotSameTestMethod || @case == AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        // The description reads "Y drug (method) vs. X drug (method)". Each
                        // method's short text comes from s_testMethodTextShort, indexed by the
                        // drug's TestMethod cast to int.
                        var plotDescription = $"{Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].DrugName} ({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]}) vs. {Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].DrugName} ({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]})";
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, plotDescription, false, false, 0);
                        // This count uses TheGraphTot, the number of isolates in the graph, rather
                        // than TheNumIsolates written earlier in the heading.
                        var isolateCount = Resources.NumberOfIsolates + $" = {TheGraphTot}";
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, isolateCount, false, false, 0);
                        // The legend says whether the plotted numbers are isolate counts or
                        // percentages of the total, following the ScatterPlotCounts option.
                        var counts = Globals.s_analysisOptions.ScatterPlotCounts ? Resources.NumbersRepresentTheNumberOfIsolates : Resources.NumbersRepresentThePercentOfTheTotalNumberOfIsolates;
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, counts, false, false, 0);
                        // The equation is written only when the regression option is on and both
                        // coefficients are non-zero. An exact 0 for either one suppresses the
                        // equation and the r/n line.
                        if (Globals.s_analysisOptions.RegressionLine && TheBETA0 != 0 && TheBETA1 != 0)
                        {
                            string YAxisText;
                            // Axis labels: DISK uses the plain method text, MIC and ETEST are
                            // wrapped as log2(...), and any other method gives an empty label. The
                            // same rule is applied to the X axis below.
                            switch (Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod)
                            {
                                case TorroTec.Drug.TestCodes.DISK:
                                    {
                                        YAxisText = Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod];
                                        break;
                                    }

                                case TorroTec.Drug.TestCodes.MIC:
                                case TorroTec.Drug.TestCodes.ETEST:
                                    {
                                        YAxisText = $"log2({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]})";
                                        break;
                                    }

                                default:
                                    {
                                        YAxisText = "";
                                        break;
                                    }
                            }

                            string XAxisText;
                            switch (Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod)
                            {
                                case TorroTec.Drug.TestCodes.DISK:
                                    {
                                        XAxisText = Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod];
                                        break;
                                    }

                                case TorroTec.Drug.TestCodes.MIC:
                                case TorroTec.Drug.TestCodes.ETEST:
                                    {
                                        XAxisText = $"log2({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]})";
                                        break;
                                    }

                                default:
                                    {
                                        XAxisText = "";
                                        break;
                                    }
                            }

                            string RegressionLineEquation;
                            // The sign is written out so a negative slope reads as subtraction.
                            // With BETA0 = 3.456 and BETA1 = -0.5, the "0.0#" format gives "Y =
                            // 3.46 - 0.5 X". With BETA1 = 2, it gives "Y = 3.46 + 2.0 X".
                            if (TheBETA1 >= 0.0f)
                            {
                                RegressionLineEquation = $"{YAxisText} = {TheBETA0.ToString("0.0#")} + {TheBETA1.ToString("0.0#")} {XAxisText}";
                            }
                            else
                            {
                                RegressionLineEquation = $"{YAxisText} = {TheBETA0.ToString("0.0#")} - {Math.Abs(TheBETA1).ToString("0.0#")} {XAxisText}";
                            }

                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, RegressionLineEquation, false, false, 0);
                            // r is shown with exactly two decimals, and n is the number of points
                            // used in the regression, TheRegressTot.
                            var RegressionLineR = $"r = {TheRegressionR.ToString("0.00")}  n = {TheRegressTot}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, RegressionLineR, false, false, 0);
                        }

                        break;
                    }

                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        string LetterMeaning;
                        string spaceMeaning;
                        // Legend for the profile strings. When ProfileIntWithSusc is set,
                        // intermediate results count with susceptible, so a letter means resistant
                        // only. Otherwise a letter covers resistant or intermediate and a space
                        // means susceptible only.
                        if (Globals.s_analysisOptions.ProfileIntWithSusc)
                        {
                            LetterMeaning = $"{Resources.Letter} = {Resources.Resistant}";
                            spaceMeaning = $"{Resources.Space} = {Resources.SusceptibleOrIntermediate}";
                        }
                        else
                        {
                            LetterMeaning = $"{Resources.Letter} = {Resources.ResistantOrIntermediate}";
                            spaceMeaning = $"{Resources.Space} = {Resources.Susceptible}";
                        }

                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, LetterMeaning, false, false, 0);
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, spaceMeaning, false, false, 0);
                        var dashMeaning = $"- = {Resources.NotTested}";
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, dashMeaning, false, false, 0);
                        var questionMeaning = $"? = {Resources.NoInterpretationPossible}";
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, questionMeaning, false, false, 0);
                        // Each profile antibiotic heading gets its own row, from index 1 of the
                        // caller's array.
                        int loopTo3 = Information.UBound(TheProfileAbxHeadings, 1);
                        for (int i = 1; i <= loopTo3; i++)
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TheProfileAbxHeadings[i], false, false, 0);
                        break;
                    }

                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                    {
                        // The summary heading pair is used for the summary study itself or for
                        // part 2 of a plain listing. Otherwise only the listing title is written.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary || AnalysisPart == 2)
                        {
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, Resources.IsolateListingSummary, false, false, 0);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, Resources.NumberOfPatientsByMonth, false, false, 0);
                        }
                        else
                        {
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, Resources.IsolateListing, false, false, 0);
                        }

                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        ClusterAlertOptions options = Globals.s_analysisClusterDetectionOptions;
                        // Method numbers 0 to 4 and 6 to 7 pass this test. Number 5, and anything
                        // above 7, write no cluster details at all.
                        if ((int)options.AnalysisMethod <= 4 || (int)options.AnalysisMethod >= 6 && (int)options.AnalysisMethod <= 7)
                        {
                            // The method number is used directly as an index into
                            // s_clusterDetectionAlgorithms for the description text.
                            string analysisMethod = Globals.s_clusterDetectionAlgorithms[(int)options.AnalysisMethod];
                            // A suffix names the analysis type. Any type not listed leaves the
                            // algorithm name without a suffix.
                            switch (options.AnalysisType)
                            {
                                case ClusterAnalysisType.Retrospective:
                                    {
                                        analysisMethod += $" - {Resources.RetrospectiveAnalysis}";
                                        break;
                                    }

                                case ClusterAnalysisType.Prospective:
                                    {
                                        analysisMethod += $" - {Resources.ProspectiveAnalysis}";
                                        break;
                                    }

                                case ClusterAnalysisType.SimulatedProspective:
                                    {
                                        analysisMethod += $" - {Resources.SimulatedProspectiveAnalysis}";
                                        break;
                                    }
                            }

                            // Unlike the other rows, this call passes 2 as its third argument.
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 2, 2, analysisMethod, false, false, 0);
                            string startDateString;
                            var startDateType = options.StartDateType;
                            // Default start dates read as "first isolate found", specific dates
                            // are formatted with ToSaTScanString, and any other date type leaves
                            // the value empty. The end date below follows the same rule.
                            if (startDateType == ES_Common.dateTypes.dateTypeDefault)
                            {
                                startDateString = Resources.FirstIsolateFound;
                            }
                            else if (startDateType == ES_Common.dateTypes.dateTypeSpecific)
                            {
                                startDateString = options.StartDate.ToSaTScanString();
                            }
                            else
                            {
                                startDateString = string.Empty;
                            }

                            var startDateDescription = $"{Resources.StartDate} = {startDateString}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, startDateDescription, false, false, 0);
                            string endDateString;
                            var endDateType = options.EndDateType;
                            if (endDateType == ES_Common.dateTypes.dateTypeDefault)
                            {
                                endDateString = Resources.LastIsolateFound;
                            }
                            else if (endDateType == ES_Common.dateTypes.dateTypeSpecific)
                            {
                                endDateString = options.EndDate.ToSaTScanString();
                            }
                            else
                            {
                                endDateString = string.Empty;
                            }

                            var endDateDescription = $"{Resources.EndDate} = {endDateString}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, endDateDescription, false, false, 0);
                            // Latitude/longitude input lists one file, and meta-location input
                            // lists two: the meta locations file, then the neighbors file. Any
                            // other option lists none. Path and name are joined directly, so the
                            // stored path must already end with its separator.
                            switch (options.GeoFileType)
                            {
                                case ClusterAnalysisGeographicFileOption_enum.LatLong:
                                    {
                                        var geoFilename = options.GeoFileLatitudeLongitudeFilePath + options.GeoFileLatitudeLongitudeFileName;
                                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, geoFilename, false, false, 0);
                                        break;
                                    }

                                case ClusterAnalysisGeographicFileOption_enum.MetaNeighbor:
                                    {
                                        var geoFilename = options.GeoFileMetaLocationsFilePath + options.GeoFileMetaLocationsFileName;
                                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, geoFilename, false, false, 0);
                                        geoFilename = options.GeoFileNeighborsFilePath + options.GeoFileNeighborsFileName;
                                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, geoFilename, false, false, 0);
                                        break;
                                    }
                            }

                            var maximumClusterLengthDescription = $"{Resources.MaximumClusterLength} = {options.MaxClusterLength}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, maximumClusterLengthDescription, false, false, 0);
                            // The number of baseline days is written only for the prospective and
                            // simulated prospective types.
                            if (options.AnalysisType == ClusterAnalysisType.Prospective || options.AnalysisType == ClusterAnalysisType.SimulatedProspective)
                            {
                                var baselineDataDescription = $"{Resources.BaselineData} = {options.NumberOfBaselineDays}";
                                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, baselineDataDescription, false, false, 0);
                            }

                            var monteCarloSimDescription = $"{Resources.MonteCarloSimulations} = {options.NumMonteCarloSimulations}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, monteCarloSimDescription, false, false, 0);
                            // Retrospective runs report a p-value threshold, and both prospective
                            // types report a recurrence interval threshold. Any other type leaves
                            // the string empty, and the check below then writes no row.
                            string statAlertDefDescription = string.Empty;
                            switch (options.AnalysisType)
                            {
                                case ClusterAnalysisType.Retrospective:
                                    {
                                        statAlertDefDescription = $"{Resources.PValueThreshold} = {options.ThresholdPvalue}";
                                        break;
                                    }

                                case ClusterAnalysisType.Prospective:
                                case ClusterAnalysisType.SimulatedProspective:
                                    {
                                        statAlertDefDescription = $"{Resources.RecurrenceIntervalThreshold} = {options.ThresholdRecurrenceInterval}";
                                        break;
                                    }
                            }
                            if (!string.IsNullOrEmpty(statAlertDefDescription))
                            {
                                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, statAlertDefDescription, false, false, 0);
                            }
                        }

                        break;
                    }
            }

            // A final blank row separates the heading from whatever the caller writes next.
            TheCurrentRow += 1;
            return true;
        }

        /// <summary>
        /// The reader is used only for its column names and types, and its column 0 and
        /// DatabaseFields index 0 are both skipped. ColumnHasData is reallocated to
        /// DatabaseFields.Length. Columns not flagged ExcludeEmptyColumn count as having data
        /// without a query, and DatabaseFields entries with no matching reader column stay false.
        /// Returns true once any HIDDEN column is known to have data.
        /// </summary>
        public static bool FindEmptyColumns(SQLiteConnection outputConnection, SQLiteDataReader outputReader, DataField[] DatabaseFields, DataFieldOtherInfo[] DatabaseFieldsOtherInfo, ref bool[] ColumnHasData, string CurrentResultsTable)
        {
            bool foundOmittedData = false;
            // The queue holds batches of SELECT statements and starts with one empty batch, so the
            // first flagged column has a list to join.
            var selectClauseQueue = new List<List<string>>() { new List<string>() };
            ColumnHasData = new bool[DatabaseFields.Length];
            // Inside [ ] identifiers, SQLite escapes a closing bracket by doubling it. A table
            // named a]b becomes [a]]b]. Null becomes an empty name.
            string quotedTable = (CurrentResultsTable ?? "").Replace("]", "]]");
            int columnCount = outputReader.FieldCount;
            for (int thisResultsColumn = 1, loopTo = columnCount - 1; thisResultsColumn <= loopTo; thisResultsColumn++)
            {
                var thisFieldName = outputReader.GetName(thisResultsColumn);
                for (int datafieldIndex = 1, loopTo1 = DatabaseFields.Length - 1; datafieldIndex <= loopTo1; datafieldIndex++)
                {
                    if (DatabaseFields[datafieldIndex].dbName == thisFieldName)
                    {
                        if (DatabaseFieldsOtherInfo[datafieldIndex].ExcludeEmptyColumn)
                        {
                            // When the current batch already has 500 statements, a new one is
                            // started. For example, 1200 flagged columns run as batches of 500,
                            // 500 and 200, keeping each UNION ALL within SQLite's default limit of
                            // 500 compound SELECT terms.
                            if (selectClauseQueue.Last().Count >= 500)
                                selectClauseQueue.Add(new List<string>());
                            // The name is placed in the query twice: as a string literal with
                            // single quotes doubled (O'Brien becomes 'O''Brien'), and as a
                            // bracketed identifier with ] doubled.
                            string literalName = (thisFieldName ?? "").Replace("'", "''");
                            string quotedName = (thisFieldName ?? "").Replace("]", "]]");
                            // For string columns an empty string counts as no value as well as
                            // NULL. For every other type only NULL counts as empty.
                            if (outputReader.GetFieldType(thisResultsColumn) == typeof(string))
                            {
                                // check for length
                                selectClauseQueue.Last().Add($"SELECT '{literalName}' AS [FieldName], (COUNT(1) > 0) AS [HasValues] FROM [{quotedTable}] WHERE [{quotedName}] IS NOT NULL AND [{quotedName}] <> ''");
                            }
                            else
                            {
                                selectClauseQueue.Last().Add($"SELECT '{literalName}' AS [FieldName], (COUNT(1) > 0) AS [HasValues] FROM [{quotedTable}] WHERE [{quotedName}] IS NOT NULL");
                            }
                        }
                        else
                        {
                            // Unflagged columns are assumed to have data. If such a column is also
                            // HIDDEN, the result is already true without running any query.
                            ColumnHasData[datafieldIndex] = true;
                            if ((DatabaseFieldsOtherInfo[datafieldIndex].ColumnScreenStatus ?? "") == "HIDDEN")
                            {
                                foundOmittedData = true;
                            }
                        }

                        // Only the first DatabaseFields entry with a matching dbName is used for
                        // each reader column.
                        break;
                    }
                }
            }

            foreach (var selectSet in selectClauseQueue)
            {
                // Each batch runs as one statement. Every SELECT in it returns a single row
                // holding the field name and a 1 or 0 from the COUNT comparison, so the reader
                // yields one row per flagged column.
                using (SQLiteCommand emptyColumnAnalysisCommand = new SQLiteCommand(string.Join(" UNION ALL ", selectSet), outputConnection))
                {
                    using (var foundValuesReader = emptyColumnAnalysisCommand.ExecuteReader())
                    {
                        while (foundValuesReader.Read())
                        {
                            var fieldName = DatabaseHelper.NullSafeString(foundValuesReader["FieldName"]);
                            // HasValues is true only when the value read equals 1.
                            var hasValues = DatabaseHelper.NullSafeLong(foundValuesReader["HasValues"], 0L) == 1;
                            for (int datafieldIndex = 1, loopTo2 = DatabaseFields.Length - 1; datafieldIndex <= loopTo2; datafieldIndex++)
                            {
                                // The row is matched back to its DatabaseFields entry by name, and
                                // ColumnHasData takes the queried result, so flagged columns with
                                // no values end up false.
                                if (DatabaseFields[datafieldIndex].dbName == fieldName)
                                {
                                    ColumnHasData[datafieldIndex] = hasValues;
                                    // Once a HIDDEN column with data has been seen, the flag stays
                                    // true and no more status checks are made, but ColumnHasData
                                    // is still filled for every remaining row.
                                    if (!foundOmittedData && hasValues)
                                    {
                                        if ((DatabaseFieldsOtherInfo[datafieldIndex].ColumnScreenStatus ?? "") == "HIDDEN")
                                        {
                                            foundOmittedData = true;
                                        }
                                    }

                                    break;
                                }
                            }
                        }
                    }
                }
            }

            // True means at least one column whose ColumnScreenStatus is HIDDEN contains data.
            // False means none does, or none was found.
            return foundOmittedData;
        }
    }
}
