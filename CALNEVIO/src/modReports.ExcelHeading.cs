/*
 * Writes the heading rows of an analysis report into an EPPlus worksheet and tells the caller
 * which result columns hold data. ExcelOutputHeading reads the laboratory, data files, options,
 * criteria and cluster settings from the shared Globals state. It writes one text line at a time
 * through modExcelRoutines.ExcelSaveText and passes the current row by reference through every
 * call, so the caller gets back the row where the heading ends. FindEmptyColumns matches the
 * columns of an open results reader against the field list, runs batched SQLite counting queries
 * for the columns flagged for testing, and fills one flag per field. Both methods treat arrays as
 * one-based and leave index 0 unused.
 */
#pragma warning disable 414

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlTypes;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using System.Resources;

using AMRIE.Library;
using TorroTec;

using Microsoft.VisualBasic;
using System.Data.SQLite;
using System.Data.Common;

namespace CALNEVIO
{
    /// <summary>
    /// Static module of report helpers with no fields of its own, so all state comes from
    /// parameters and Globals.
    /// </summary>
    static partial class modReports
    {

        /// <summary>
        /// Writes the heading block starting at TheCurrentRow and hands TheCurrentRow back to the
        /// caller by reference. Lines come in a fixed order: laboratory, organism, data files,
        /// isolate count, duplicate rule, expert rules, criteria, then a block that depends on
        /// Globals.Analysis.Study. AnalysisPart chooses between the first and second part of RIS
        /// and isolate listing reports. The method always returns true.
        /// </summary>
        public static bool ExcelOutputHeading(
            ref OfficeOpenXml.ExcelWorksheet TheWorksheet, ref int TheCurrentRow, ref int AnalysisPart,
            ref string TheOutputOrganism, ref float ThePerctRes, ref float ThePerctInt, ref float ThePerctSDD, ref float ThePerctSusc, ref float ThePerctUnk, ref float ThePerctNonSusc,
            ref string[] TheProfileAbxHeadings, ref int TheNumIsolates,
            ref int TheGraphTot,
            ref int TheRegressTot, ref float TheBETA0, ref float TheBETA1, ref float TheRegressionR,
            ref string CallingRoutine)
        {

            // The laboratory name is the only line given a size argument (16).
            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, Globals.Laboratory.LaboratoryName, false, false, 16);
            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TheOutputOrganism, false, true);

            // datafile names
            if (CallingRoutine != "ENTRY")
            {
                System.Text.StringBuilder tmpStr2 = new System.Text.StringBuilder($"{TorroTec.TorroTec_Resources.Resources.DataFiles} = ");
                // Lists at most 20 names, starting at index 1. The comma test compares against the
                // full upper bound rather than 20, so with more than 20 files the twentieth name
                // is followed by ", " and then "...". With 25 files the text ends "f19, f20, ...".
                // With no files the loop never runs, and only the label and " = " are written.
                for (int i = 1; i <= Math.Min(Information.UBound((Array)Globals.s_analysisFiles, 1), 20); i++)
                {
                    tmpStr2.Append(Globals.s_analysisFiles[i].FileName);
                    if (i != Information.UBound((Array)Globals.s_analysisFiles, 1))
                    {
                        tmpStr2.Append(", ");
                    }
                    if (i == 20)
                    {
                        tmpStr2.Append("...");
                    }
                }
                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, tmpStr2.ToString());
            }

            // This count comes from TheNumIsolates; scatterplot headings later write a second
            // count taken from TheGraphTot.
            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TorroTec.TorroTec_Resources.Resources.NumberOfIsolates + " = " + TheNumIsolates.ToString());

            if (Globals.s_analysisOptions.AnalysisDuplicateUnit != AnalysisOptions.AnalysisDuplicateUnitModes.NONE)
            {
                // One extra row is skipped before the duplicate rule line.
                TheCurrentRow += 1;
                string duplicateString = "";
                // Only the two listed modes have text; any other mode that is not NONE writes an
                // empty line.
                switch (Globals.s_analysisOptions.AnalysisDuplicateUnit)
                {
                    case AnalysisOptions.AnalysisDuplicateUnitModes.ByPatient:
                        duplicateString = TorroTec.TorroTec_Resources.Resources.OnePerPatient;
                        break;
                    case AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype:
                        duplicateString = TorroTec.TorroTec_Resources.Resources.OnePerEpisode_strain;
                        break;
                }
                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, duplicateString);
            }

            if (Globals.s_analysisOptions.UseExpertInterpretations)
            {
                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TorroTec.TorroTec_Resources.Resources.UseSpecialInterpretationRules);
            }

            // The single | evaluates both UBound calls. The OR banner is written only when at
            // least one criteria list has entries and OrCriteria is set, and a row is skipped
            // before and after it.
            if (Information.UBound((Array)Globals.s_criteria, 1) != 0 | Information.UBound((Array)Globals.s_drugCriteriaAbridged, 1) != 0)
            {
                if (Globals.Analysis.OrCriteria)
                {
                    TheCurrentRow += 1;

                    modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TorroTec.TorroTec_Resources.Resources.IsolatesSatisfyAtLeastOneOfTheFollowingCriteria);
                    TheCurrentRow += 1;
                }
            }

            // From the Criteria screen
            for (int i = 1; i <= Information.UBound((Array)Globals.s_criteria, 1); i++)
            {
                // Each general criterion becomes one line of the form "field = value".
                var criteria = Globals.s_criteria[i];

                string criteriaCooked;
                int vFieldNum = criteria.VariableFieldNumber;
                // A field number of -1 means hospital day. It is not looked up in s_labDataFields;
                // its label comes from resources and its value from DisplayText.
                if (vFieldNum == -1)
                {
                    criteriaCooked = $"{TorroTec.TorroTec_Resources.Resources.HospitalDay} = {criteria.DisplayText}";
                }
                else
                {
                    criteriaCooked = $"{DynamicTranslator.DataField(Globals.s_labDataFields[criteria.VariableFieldNumber].Description)} = ";
                    // Only text and date fields get a value. Any other dbType leaves the line as
                    // "Description = " with nothing after it, and a null dbType is compared as an
                    // empty string.
                    switch (Globals.s_labDataFields[criteria.VariableFieldNumber].dbType ?? "")
                    {
                        case var @case when @case == (FieldTypes.Text ?? ""):
                            {
                                criteriaCooked += criteria.DisplayText;
                                break;
                            }

                        case var case1 when case1 == (FieldTypes.Date_ ?? ""):
                            {
                                // Date ranges print StartDate and EndDate in the current culture's
                                // short date pattern ("d"), separated by " : ".
                                criteriaCooked += $"{criteria.StartDate:d} : {criteria.EndDate:d}";
                                break;
                            }
                    }
                }

                // Criteria that exclude matching isolates get the Exclude text in parentheses,
                // after three spaces.
                if (criteria.ExcludeIsolate)
                {
                    criteriaCooked += $"   ({TorroTec.TorroTec_Resources.Resources.Exclude})";
                }
                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, criteriaCooked);
            }

            // Criteria screen for antibiotics
            for (int i = 1; i <= Information.UBound((Array)Globals.s_drugCriteriaAbridged, 1); i++)
            {
                var criteria = Globals.s_drugCriteriaAbridged[i];
                // Antibiotic criteria index s_labDrugs by AntibioticNumber and print the drug name
                // followed by the criterion's DisplayText.
                string criteriaCooked = $"{Globals.s_labDrugs[criteria.AntibioticNumber].DrugName} {criteria.DisplayText}";
                if (criteria.ExcludeIsolate)
                {
                    criteriaCooked += $"   ({TorroTec.TorroTec_Resources.Resources.Exclude})";
                }
                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, criteriaCooked);
            }

            // The rest of the heading depends on the study type; types with an empty case add
            // nothing before the closing row.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                    {
                        // Percentages print only in the second part of an RIS report, with default
                        // float formatting, so 12.5f prints as 12.5. The lines are written in the
                        // order of the save calls (resistant, intermediate, SDD, susceptible,
                        // unknown, non-susceptible), which is not the order of the variable
                        // numbers.
                        if (AnalysisPart == 2)
                        {
                            string strTmp4 = $"  %{TorroTec.TorroTec_Resources.Resources.Resistant} = {ThePerctRes}";
                            string strTmp5 = $"  %{TorroTec.TorroTec_Resources.Resources.Intermediate} = {ThePerctInt}";
                            string strTmp8 = $"  %{TorroTec.TorroTec_Resources.Resources.SusceptibleDoseDependent} = {ThePerctSDD}";
                            string strTmp6 = $"  %{TorroTec.TorroTec_Resources.Resources.Susceptible} = {ThePerctSusc}";
                            string strTmp7 = $"  %{TorroTec.TorroTec_Resources.Resources.Unknown} = {ThePerctUnk}";
                            string strTmp3 = $"  %{TorroTec.TorroTec_Resources.Resources.NonSusceptible} = {ThePerctNonSusc}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp4);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp5);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp8);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp6);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp7);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp3);
                        }

                        break;
                    }

                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        // Header
                        string strTmp = $"{Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].DrugName} ({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]}) vs. {Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].DrugName} ({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]})";
                        // The title line reads "Y drug (method) vs. X drug (method)". The short
                        // method text is found by casting each drug's TestMethod to an index into
                        // s_testMethodTextShort.
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                        // This count comes from TheGraphTot rather than TheNumIsolates.
                        strTmp = $"{TorroTec.TorroTec_Resources.Resources.NumberOfIsolates} = {TheGraphTot}";
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);

                        string strTmp2;
                        // ScatterPlotCounts decides whether the legend says the cell numbers are
                        // counts or percentages of the total.
                        if (Globals.s_analysisOptions.ScatterPlotCounts)
                        {
                            strTmp2 = TorroTec.TorroTec_Resources.Resources.NumbersRepresentTheNumberOfIsolates;
                        }
                        else
                        {
                            strTmp2 = TorroTec.TorroTec_Resources.Resources.NumbersRepresentThePercentOfTheTotalNumberOfIsolates;
                        }
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp2);

                        // Regression strings
                        if ((Globals.s_analysisOptions.RegressionLine) && (TheBETA0 != 0) && (TheBETA1 != 0))
                        {
                            // The regression lines are written only when RegressionLine is on and
                            // both coefficients are nonzero, so an intercept or slope of exactly
                            // zero suppresses them. For axis labels, disk methods use the short
                            // text as it is, MIC and Etest are wrapped as log2(...), and any other
                            // method gives an empty label.
                            string str1;
                            switch (Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod)
                            {
                                case Drug.TestCodes.Disk:
                                    {
                                        str1 = Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod];
                                        break;
                                    }

                                case Drug.TestCodes.MIC:
                                case Drug.TestCodes.Etest:
                                    {
                                        str1 = $"log2({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]})";
                                        break;
                                    }

                                default:
                                    {
                                        str1 = string.Empty;
                                        break;
                                    }
                            }

                            string str3;
                            // The X-axis drug follows the same label rule as the Y axis.
                            switch (Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod)
                            {
                                case Drug.TestCodes.Disk:
                                    {
                                        str3 = Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod];
                                        break;
                                    }

                                case Drug.TestCodes.MIC:
                                case Drug.TestCodes.Etest:
                                    {
                                        str3 = $"log2({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]})";
                                        break;
                                    }

                                default:
                                    {
                                        str3 = string.Empty;
                                        break;
                                    }
                            }

                            string strTmp3;
                            // The slope's sign goes into the text and its absolute value is
                            // printed, so BETA0 = 1.5 and BETA1 = -0.25 give "Y = 1.5 - 0.25 X".
                            // The "0.0#" format keeps one or two decimals: 2 becomes 2.0 and 1.234
                            // becomes 1.23.
                            if (TheBETA1 >= 0)
                            {
                                strTmp3 = $"{str1} = {TheBETA0.ToString("0.0#")} + {TheBETA1.ToString("0.0#")} {str3}";
                            }
                            else
                            {
                                strTmp3 = $"{str1} = {TheBETA0.ToString("0.0#")} - {Math.Abs(TheBETA1).ToString("0.0#")} {str3}";
                            }
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp3);
                            // r is printed with two decimals, next to the regression count
                            // TheRegressTot.
                            string strTmp4 = $"r = {TheRegressionR.ToString("0.00")}  n = {TheRegressTot}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp4);
                        }

                        break;
                    }

                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        string strTmp;
                        // ProfileIntWithSusc decides where intermediate results fall in the
                        // legend. When it is set, a letter means resistant and a space means
                        // susceptible or intermediate. When it is not set, a letter means
                        // resistant or intermediate and a space means susceptible.
                        if (Globals.s_analysisOptions.ProfileIntWithSusc)
                        {
                            strTmp = $"{TorroTec.TorroTec_Resources.Resources.Letter} = {TorroTec.TorroTec_Resources.Resources.Resistant}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                            strTmp = $"{TorroTec.TorroTec_Resources.Resources.Space} = {TorroTec.TorroTec_Resources.Resources.SusceptibleOrIntermediate}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                        }
                        else
                        {
                            strTmp = $"{TorroTec.TorroTec_Resources.Resources.Letter} = {TorroTec.TorroTec_Resources.Resources.ResistantOrIntermediate}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                            strTmp = $"{TorroTec.TorroTec_Resources.Resources.Space} = {TorroTec.TorroTec_Resources.Resources.Susceptible}";
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                        }

                        // The "-" and "?" legend entries are written under both settings.
                        strTmp = $"- = {TorroTec.TorroTec_Resources.Resources.NotTested}";
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                        strTmp = $"? = {TorroTec.TorroTec_Resources.Resources.NoInterpretationPossible}";
                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);

                        // Profile antibiotic headings come from the caller's array, starting at
                        // index 1; an array with upper bound 0 adds none.
                        for (int i = 1; i <= Information.UBound((Array)TheProfileAbxHeadings, 1); i++)
                        {
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TheProfileAbxHeadings[i]);
                        }

                        break;
                    }

                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                    {
                        // The summary heading is used for the summary study type in either part
                        // and for part 2 of a plain listing. Part 1 of a plain listing gets the
                        // listing heading instead.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary
                            | AnalysisPart == 2)
                        {
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TorroTec.TorroTec_Resources.Resources.IsolateListingSummary);
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TorroTec.TorroTec_Resources.Resources.NumberOfPatientsByMonth);
                        }
                        else
                        {
                            modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, TorroTec.TorroTec_Resources.Resources.IsolateListing);
                        }

                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        // Get SaTScan params
                        ref var clusterOptions = ref Globals.s_analysisClusterDetectionOptions;

                        // clusterOptions is a ref local that aliases
                        // Globals.s_analysisClusterDetectionOptions, so the global is read
                        // directly. Only the eight listed methods produce lines; any other method
                        // leaves the cluster block empty.
                        switch (clusterOptions.AnalysisMethod)
                        {
                            case ClusterAnalysisMethod.SpaceTimePoisson:
                            case ClusterAnalysisMethod.TemporalPoisson:
                            case ClusterAnalysisMethod.SpaceTimeUniform:
                            case ClusterAnalysisMethod.TemporalUniform:
                            case ClusterAnalysisMethod.SpatialMultinomial:
                            case ClusterAnalysisMethod.SpaceTimePermutation:
                            case ClusterAnalysisMethod.TemporalMultinomial:
                            case ClusterAnalysisMethod.SpaceTimeMultinomial:
                                {
                                    string strTmp = string.Empty;
                                    // The chosen method's algorithm name is compared with each
                                    // listed method's name, and the matching name is copied.
                                    // strTmp therefore ends equal to the display name from
                                    // s_clusterDetectionAlgorithms, or stays empty if nothing
                                    // matches.
                                    switch (Globals.s_clusterDetectionAlgorithms[(int)Globals.s_analysisClusterDetectionOptions.AnalysisMethod])
                                    {
                                        case var @case when @case == Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpaceTimePoisson]:
                                            {
                                                strTmp = Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpaceTimePoisson];
                                                break;
                                            }

                                        case var case1 when case1 == Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.TemporalPoisson]:
                                            {
                                                strTmp = Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.TemporalPoisson];
                                                break;
                                            }

                                        case var case2 when case2 == Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpaceTimeUniform]:
                                            {
                                                strTmp = Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpaceTimeUniform];
                                                break;
                                            }

                                        case var case3 when case3 == Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.TemporalUniform]:
                                            {
                                                strTmp = Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.TemporalUniform];
                                                break;
                                            }

                                        case var case4 when case4 == Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpatialMultinomial]:
                                            {
                                                strTmp = Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpatialMultinomial];
                                                break;
                                            }

                                        case var case5 when case5 == Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpaceTimePermutation]:
                                            {
                                                strTmp = Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpaceTimePermutation];
                                                break;
                                            }

                                        case var case6 when case6 == Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.TemporalMultinomial]:
                                            {
                                                strTmp = Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.TemporalMultinomial];
                                                break;
                                            }

                                        case var case7 when case7 == Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpaceTimeMultinomial]:
                                            {
                                                strTmp = Globals.s_clusterDetectionAlgorithms[(int)ClusterAnalysisMethod.SpaceTimeMultinomial];
                                                break;
                                            }
                                    }
                                    // The analysis type appends " - " and its label; a type not
                                    // listed here leaves only the algorithm name.
                                    switch (clusterOptions.AnalysisType)
                                    {
                                        case ClusterAnalysisType.Retrospective:
                                            {
                                                strTmp += $" - {TorroTec.TorroTec_Resources.Resources.RetrospectiveAnalysis}";
                                                break;
                                            }

                                        case ClusterAnalysisType.Prospective:
                                            {
                                                strTmp += $" - {TorroTec.TorroTec_Resources.Resources.ProspectiveAnalysis}";
                                                break;
                                            }

                                        case ClusterAnalysisType.SimulatedProspective:
                                            {
                                                strTmp += $" - {TorroTec.TorroTec_Resources.Resources.SimulatedProspectiveAnalysis}";
                                                break;
                                            }
                                    }

                                    // This line alone passes 2 as the first numeric argument to
                                    // ExcelSaveText; every other heading line passes 1.
                                    modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 2, 2, strTmp);
                                    string strTmp3;
                                    // StartDateType 0 means the first isolate found, 1 means the
                                    // fixed StartDate formatted by ToSaTScanString, and any other
                                    // value prints an empty date after the label.
                                    switch (clusterOptions.StartDateType)
                                    {
                                        case 0:
                                            {
                                                strTmp3 = TorroTec.TorroTec_Resources.Resources.FirstIsolateFound;
                                                break;
                                            }

                                        case 1:
                                            {
                                                strTmp3 = clusterOptions.StartDate.ToSaTScanString();
                                                break;
                                            }

                                        default:
                                            {
                                                strTmp3 = string.Empty;
                                                break;
                                            }
                                    }
                                    strTmp = $"{TorroTec.TorroTec_Resources.Resources.StartDate} = {strTmp3}";
                                    modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);

                                    string strTmp2;
                                    // EndDateType uses the same codes: 0 for the last isolate
                                    // found and 1 for the fixed EndDate.
                                    switch (clusterOptions.EndDateType)
                                    {
                                        case 0:
                                            {
                                                strTmp2 = TorroTec.TorroTec_Resources.Resources.LastIsolateFound;
                                                break;
                                            }

                                        case 1:
                                            {
                                                strTmp2 = clusterOptions.EndDate.ToSaTScanString();
                                                break;
                                            }

                                        default:
                                            {
                                                strTmp2 = string.Empty;
                                                break;
                                            }
                                    }
                                    strTmp = $"{TorroTec.TorroTec_Resources.Resources.EndDate} = {strTmp2}";
                                    modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);

                                    // GIS Files
                                    switch (clusterOptions.GeoFileType)
                                    {
                                        // GeoFileType 1 writes the single latitude/longitude file,
                                        // and 2 writes the meta-locations file followed by the
                                        // neighbors file. Other values write no geographic line.
                                        // Each path is joined to its file name by plain
                                        // concatenation, with nothing inserted between them.
                                        case 1:
                                            {
                                                strTmp = clusterOptions.GeoFileLatitudeLongitudeFilePath + clusterOptions.GeoFileLatitudeLongitudeFileName;
                                                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                                                break;
                                            }

                                        case 2:
                                            {
                                                strTmp = clusterOptions.GeoFileMetaLocationsFilePath + clusterOptions.GeoFileMetaLocationsFileName;
                                                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                                                strTmp = clusterOptions.GeoFileNeighborsFilePath + clusterOptions.GeoFileNeighborsFileName;
                                                modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                                                break;
                                            }
                                    }

                                    strTmp = $"{TorroTec.TorroTec_Resources.Resources.MaximumClusterLength} = {clusterOptions.MaxClusterLength}";
                                    modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);

                                    // Baseline days apply only to prospective and simulated
                                    // prospective analyses; a retrospective analysis skips this
                                    // line.
                                    if ((clusterOptions.AnalysisType == ClusterAnalysisType.Prospective)
                                        | (clusterOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective))
                                    {
                                        strTmp = $"{TorroTec.TorroTec_Resources.Resources.BaselineData} = {clusterOptions.NumberOfBaselineDays}";
                                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                                    }

                                    strTmp = $"{TorroTec.TorroTec_Resources.Resources.MonteCarloSimulations} = {clusterOptions.NumMonteCarloSimulations}";
                                    modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);

                                    strTmp = string.Empty;
                                    // Retrospective analyses report a p-value threshold, and the
                                    // prospective types report a recurrence interval threshold.
                                    // For any other type strTmp stays empty and the check below
                                    // writes nothing.
                                    switch (clusterOptions.AnalysisType)
                                    {
                                        case ClusterAnalysisType.Retrospective:
                                            {
                                                strTmp = $"{TorroTec.TorroTec_Resources.Resources.PValueThreshold} = {clusterOptions.ThresholdPvalue}";
                                                break;
                                            }

                                        case ClusterAnalysisType.Prospective:
                                        case ClusterAnalysisType.SimulatedProspective:
                                            {
                                                strTmp = $"{TorroTec.TorroTec_Resources.Resources.RecurrenceIntervalThreshold} = {clusterOptions.ThresholdRecurrenceInterval}";
                                                break;
                                            }
                                    }
                                    if (!string.IsNullOrEmpty(strTmp))
                                    {
                                        modExcelRoutines.ExcelSaveText(TheWorksheet, ref TheCurrentRow, 1, 2, strTmp);
                                    }
                                }

                                break;
                        }

                        break;
                    }

                // These study types add nothing to the heading.
                case AnalysisStudyTypes.Frequencies1:
                    {
                        break;
                    }

                case AnalysisStudyTypes.SusceptibilitySummary:
                    {
                        break;
                    }

                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    {
                        break;
                    }

                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        break;
                    }
            }

            // One more row is added after the heading block before control returns to the caller.
            TheCurrentRow += 1;
            return true;
        }

        /// <summary>
        /// Fills ColumnHasData with one flag per entry of DatabaseFields. Returns true when at
        /// least one column found to hold data has ColumnScreenStatus "HIDDEN". outputReader
        /// supplies only column names and types, and its rows are never read. Columns not flagged
        /// ExcludeEmptyColumn count as having data without a query; flagged columns are counted in
        /// CurrentResultsTable over outputConnection. Fields that match no reader column stay
        /// false.
        /// </summary>
        public static bool FindEmptyColumns(SQLiteConnection outputConnection, SQLiteDataReader outputReader, TorroTec.DataField[] DatabaseFields, DataFieldOtherInfo[] DatabaseFieldsOtherInfo, ref bool[] ColumnHasData, string CurrentResultsTable)
        {
            bool returnValue = false;
            // Queries are grouped into batches of at most 500 SELECTs. The list starts with one
            // empty batch so that Last() always has a target.
            var fieldEmptyTestQuery = new List<List<string>>(1) { new List<string>() };
            // A new array replaces whatever the caller passed in, sized to DatabaseFields so that
            // indexes line up with field positions.
            ColumnHasData = new bool[DatabaseFields.Length];

            // Initialize the columns which must be tested for empty
            for (int i = 1, loopTo = outputReader.FieldCount - 1; i <= loopTo; i++)
            {
                // Reader column 0 and DatabaseFields[0] are both skipped, following the one-based
                // convention. Names are compared with null treated as empty, and the inner loop
                // stops at the first field with the same dbName.
                string readerFieldName = outputReader.GetName(i);

                for (int j = 1, loopTo1 = DatabaseFields.Length - 1; j <= loopTo1; j++)
                {
                    if ((DatabaseFields[j].dbName ?? "") == (readerFieldName ?? ""))
                    {
                        // this column was used in the query 
                        if (DatabaseFieldsOtherInfo[j].ExcludeEmptyColumn)
                        {
                            // A batch is closed at 500 entries, the default SQLite limit on terms
                            // in one compound SELECT. For example, 1201 tested columns make
                            // batches of 500, 500 and 201.
                            if (fieldEmptyTestQuery.Last().Count == 500)
                            {
                                fieldEmptyTestQuery.Add(new List<string>());
                            }
                            // The name is escaped for two contexts: single quotes are doubled for
                            // the string literal returned as FieldName, and closing brackets are
                            // doubled for the bracketed identifiers. The table name gets the same
                            // bracket escaping.
                            string literalFieldName = (readerFieldName ?? "").Replace("'", "''");
                            string quotedFieldName = (readerFieldName ?? "").Replace("]", "]]");
                            string quotedTableName = (CurrentResultsTable ?? "").Replace("]", "]]");
                            // A text column counts as empty when every value is NULL or an empty
                            // string; other types count as empty only when every value is NULL.
                            // Each SELECT returns exactly one row, because COUNT without GROUP BY
                            // always returns a row, and HasValues in that row is 1 or 0.
                            if (outputReader.GetFieldType(i) == typeof(string))
                            {
                                fieldEmptyTestQuery.Last().Add($"SELECT '{literalFieldName}' AS [FieldName], (COUNT(1) > 0) AS [HasValues] FROM [{quotedTableName}] WHERE [{quotedFieldName}] IS NOT NULL AND [{quotedFieldName}] <> ''");
                            }
                            else
                            {
                                fieldEmptyTestQuery.Last().Add($"SELECT '{literalFieldName}' AS [FieldName], (COUNT(1) > 0) AS [HasValues] FROM [{quotedTableName}] WHERE [{quotedFieldName}] IS NOT NULL");
                            }
                        }
                        else
                        {
                            // Untested columns are treated as having data, and if one of them is
                            // hidden the result becomes true right away.
                            ColumnHasData[j] = true;
                            if ((DatabaseFieldsOtherInfo[j].ColumnScreenStatus ?? "") == "HIDDEN")
                            {
                                returnValue = true;
                            }
                        }
                        break;
                    }
                }
            }

            foreach (var fieldBatch in fieldEmptyTestQuery)
            {
                // The batch's SELECTs are joined with UNION ALL so that one command returns one
                // row per tested column.
                string fieldQuery = string.Join(" UNION ALL ", fieldBatch.Select(item => $"{item}"));

                using (var cmd = new SQLiteCommand(fieldQuery, outputConnection))
                {
                    using (var dataReader = cmd.ExecuteReader())
                    {
                        while (dataReader.Read())
                        {
                            string resultFieldName = DatabaseHelper.NullSafeString(dataReader["FieldName"]);
                            // HasValues is read as a long and only exactly 1 counts as data; a
                            // NULL maps to 0 and reads as empty.
                            bool resultHasValues = DatabaseHelper.NullSafeLong(dataReader["HasValues"], 0L) == 1L;

                            for (int i = 1, loopTo = DatabaseFields.Length - 1; i <= loopTo; i++)
                            {
                                if ((DatabaseFields[i].dbName ?? "") == (resultFieldName ?? ""))
                                {
                                    ColumnHasData[i] = resultHasValues;
                                    // The hidden check is skipped once the result is already true
                                    // or when the column has no values, so only a column that
                                    // holds data can make the result true.
                                    if (returnValue | !resultHasValues)
                                    {
                                        break;
                                    }
                                    if ((DatabaseFieldsOtherInfo[i].ColumnScreenStatus ?? "") == "HIDDEN")
                                    {
                                        returnValue = true;
                                    }

                                    break;
                                }
                            }
                        }
                    }
                }
            }


            // True means at least one column marked hidden holds data.
            return returnValue;
        }
    }
}
