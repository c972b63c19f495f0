/*
 * Builds the counts and regression totals for a two-drug scatterplot. ScattIn is called once for
 * each selected record. It reads the x- and y-axis drug results, either from the record's columns
 * or from already interpreted values. It turns them into a cell (j, k) of the shared grid s_nxy,
 * raising s_graphTot, and for numeric plots with a regression line it adds the values into running
 * sums. ScattOut runs afterwards and turns those sums into slope, intercept and correlation R; the
 * two methods share only module-level fields, which ScattIn adds to and never clears.
 */
#pragma warning disable
using System;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal class ScatterplotAnalysisRoutines
        {
            public static void ScattIn(System.Data.SQLite.SQLiteDataReader reader)
            {
                // This procedure gets called for each record in the dataset meeting the specified criteria
                // There first are some checks to verify that 
                // both drugs were tested and that they aren't both zero.
                // Then it checks the validity of the data and finally increments s_nxy and graphTot

                int j, k;

                // Test-method codes of the two axis drugs: they index Globals.s_mic to pick a
                // binning rule and are also compared with 0 directly to pick raw or log2 values
                // for the regression.
                int xTest, yTest;

                float xVal, yVal;
                string xBreakpoint = string.Empty;
                float yValUntrans, xValUntrans;
                string yBreakpoint = string.Empty;
                float xPt, yPt;
                // Both bins start at 0, so an s_mic entry other than 0 or 1, or an unrecognised
                // interpretation code, leaves them there; the qualitative branch then drops the
                // record, while the numeric branch counts it in row or column 0.
                j = 0;
                k = 0;

                xTest = (int)s_analysisLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod;
                yTest = (int)s_analysisLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod;

                // Without expert interpretations the results come from the record's own columns;
                // with them they come from s_analysisCurrentLabDrugs, and the reader is not used.
                if (!Globals.s_analysisOptions.UseExpertInterpretations)
                {
                    if (Globals.s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].DrugFoundInFile)
                    {
                        // GetDrugResultValue takes the string by ref and so may rewrite it; the
                        // '<' and '>' test further down sees the string as it stands after this
                        // call.
                        xBreakpoint = TorroTec.DatabaseHelper.NullSafeString(reader[Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].DrugNumber].DrugCodeComplete]);
                        xVal = modAnalysisRoutines.GetDrugResultValue(ref xBreakpoint, s_analysisLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod);

                    }
                    else
                    {
                        // A drug absent from the file yields 0, which fails both the nonzero and
                        // the positive checks below, so the record is counted nowhere.
                        xBreakpoint = string.Empty;
                        xVal = 0;
                    }
                    if (Globals.s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].DrugFoundInFile)
                    {
                        yBreakpoint = TorroTec.DatabaseHelper.NullSafeString(reader[Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].DrugNumber].DrugCodeComplete]);
                        yVal = modAnalysisRoutines.GetDrugResultValue(ref yBreakpoint, s_analysisLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod);
                    }
                    else
                    {
                        yBreakpoint = string.Empty;
                        yVal = 0;
                    }
                }

                else
                {
                    xVal = Globals.s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestResultValue;
                    yVal = Globals.s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestResultValue;
                    xBreakpoint = Globals.s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestResultString;
                    yBreakpoint = Globals.s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestResultString;
                }

                if (!Globals.Analysis.ScatterPlotQualitative)
                {
                    if (xVal != 0 && yVal != 0)
                    {
                        // This flag is only ever set to true, never cleared, in this method.
                        s_scatterPlotBothDrugsTested = true;
                    }

                    // Binning and the log2 transform both need strictly positive values, so zero
                    // or negative results are kept out of the grid and the sums.
                    if (xVal > 0 && yVal > 0)
                    {
                        //checks the lab method of the "x" drug
                        switch (Globals.s_mic[xTest])
                        {
                            case 0:
                                // For s_mic value 0 the result is capped at NumBarsHistogram[0] +
                                // 5 and shifted down by 5; with NumBarsHistogram[0] = 40, a value
                                // of 52 is capped to 45 and lands in bin 40, while 18 lands in bin
                                // 13.
                                if (xVal > Globals.s_analysisOptions.NumBarsHistogram[0] + 5)
                                {
                                    xPt = Globals.s_analysisOptions.NumBarsHistogram[0] + 5;
                                }
                                else
                                {
                                    xPt = xVal;
                                }
                                j = (int)Math.Round(xPt - 5);
                                break;

                            //mic
                            case 1:
                                xPt = xVal;
                                // For s_mic value 1 the bin comes from
                                // FindNearestAcceptibleMicIndex rather than from the value itself;
                                // the y drug below follows the same two rules to give k.
                                j = FindNearestAcceptibleMicIndex(xPt);
                                break;
                        }

                        switch (Globals.s_mic[yTest])
                        {

                            case 0:
                                {
                                    if (yVal > Globals.s_analysisOptions.NumBarsHistogram[0] + 5)
                                    {
                                        yPt = Globals.s_analysisOptions.NumBarsHistogram[0] + 5;
                                    }
                                    else
                                    {
                                        yPt = yVal;
                                    }

                                    k = (int)Math.Round(yPt - 5);
                                    break;
                                }
                            //mic
                            case 1:
                                yPt = yVal;
                                k = FindNearestAcceptibleMicIndex(yPt);
                                break;
                        }
                        s_nxy[j, k] = s_nxy[j, k] + 1;
                        s_graphTot = s_graphTot + 1;
                        // A point joins the regression only when a line is requested, neither axis
                        // has the value 6 under test method 0, and a drug whose s_mic entry is 1
                        // has no '<' or '>' in its result string. InStr returns 0 when the text is
                        // absent, and && binds tighter than ||, so each axis clause reads "not
                        // s_mic 1, or neither sign present".
                        if (Globals.s_analysisOptions.RegressionLine && (xTest != 0 || xVal != 6) && (yTest != 0 || yVal != 6) && (Globals.s_mic[xTest] != 1 || Microsoft.VisualBasic.Strings.InStr(xBreakpoint, ">") == 0 && Microsoft.VisualBasic.Strings.InStr(xBreakpoint, "<") == 0) && (Globals.s_mic[yTest] != 1 || Microsoft.VisualBasic.Strings.InStr(yBreakpoint, ">") == 0 && Microsoft.VisualBasic.Strings.InStr(yBreakpoint, "<") == 0))
                        {
                            //log base 2 translation for xVal transmutation
                            if (xTest == 0) xValUntrans = xVal;
                            else xValUntrans = (float)(Math.Log((double)xVal) / Math.Log(2D));
                            //likewise for yvar
                            if (yTest == 0) yValUntrans = yVal;
                            else yValUntrans = (float)(Math.Log((double)yVal) / Math.Log(2D));
                            // With a test method other than 0 a result of 8 enters the sums as 3
                            // and 0.5 as -1; ScattOut reads these sums and s_regressTot.
                            s_sumy = s_sumy + yValUntrans;
                            s_sumy2 = (float)(s_sumy2 + Math.Pow((double)yValUntrans, 2));
                            s_sumx = s_sumx + xValUntrans;
                            s_sumx2 = (float)(s_sumx2 + Math.Pow(xValUntrans, 2));
                            s_sumxy = s_sumxy + xValUntrans * yValUntrans;
                            s_regressTot++;
                        }
                    }
                }
                else
                {
                    // Interpretation plots only require both results to be nonzero, so negative
                    // values still pass here, unlike in the numeric branch.
                    if (xVal != 0 && yVal != 0)
                    {
                        string xInterp, yInterp;
                        if (!Globals.s_analysisOptions.UseExpertInterpretations)
                            xInterp = Globals.s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestInterpretationRaw;
                        else
                            xInterp = Globals.s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestInterpretationExpert;

                        if (!Globals.s_analysisOptions.UseExpertInterpretations)
                            yInterp = Globals.s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestInterpretationRaw;
                        else
                            yInterp = Globals.s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestInterpretationExpert;

                        // Codes map to bins 1 to 3, with the '?' forms, NS and SDD folded into R
                        // and I. For s_mic value 0 the order is R=1, I=2, S=3; for any other value
                        // it is reversed, R=3 and S=1. A null code is treated as empty and, like
                        // any unmatched code, leaves the bin at 0.
                        if (Globals.s_mic[xTest] == 0)
                            switch (xInterp ?? "")
                        {
                            case "NS":
                            case "R?":
                            case "R":
                                j = 1;
                                break;
                            case "I?":
                            case "SDD":
                            case "SDD?":
                            case "I":
                                j = 2;
                                break;
                            case "S?":
                            case "S":
                                j = 3;
                                break;
                            default:
                                break;
                        }
                        else
                            switch (xInterp ?? "")
                            {
                                case "NS":
                                case "R?":
                                case "R":
                                    j = 3;
                                    break;
                                case "I?":
                                case "SDD":
                                case "SDD?":
                                case "I":
                                    j = 2;
                                    break;
                                case "S?":
                                case "S":
                                    j = 1;
                                    break;
                                default:
                                    break;
                            }

                        if (Globals.s_mic[yTest] == 0)
                            switch (yInterp ?? "")
                            {
                                case "NS":
                                case "R?":
                                case "R":
                                    k = 1;
                                    break;
                                case "I?":
                                case "SDD":
                                case "SDD?":
                                case "I":
                                    k = 2;
                                    break;
                                case "S?":
                                case "S":
                                    k = 3;
                                    break;
                                default:
                                    break;
                            }
                        else
                            switch (yInterp ?? "")
                            {
                                case "NS":
                                case "R?":
                                case "R":
                                    k = 3;
                                    break;
                                case "I?":
                                case "SDD":
                                case "SDD?":
                                case "I":
                                    k = 2;
                                    break;
                                case "S?":
                                case "S":
                                    k = 1;
                                    break;
                                default:
                                    break;
                            }

                        // A record is counted only when both codes were recognised, so bin 0 is
                        // never filled in this mode.
                        if (j > 0 && k > 0)
                        {
                            s_nxy[j, k] = s_nxy[j, k] + 1;
                            s_graphTot = s_graphTot + 1;
                        }


                    }
                }//end if(!Analysis.ScatterPlotQualitative)
            }

            /// <summary>
            /// Turns the sums from ScattIn into a least-squares line. It does nothing for
            /// qualitative plots, when no line is requested or when no point reached the sums, and
            /// then the earlier slope, intercept and R stay as they were.
            /// </summary>
            public static void ScattOut()
            {


                if (Globals.s_analysisOptions.RegressionLine && !Globals.Analysis.ScatterPlotQualitative)
                {
                    if (s_regressTot != 0)
                    {
                        // These are the centred sums Sxx, Syy and Sxy; for the points (1,2),
                        // (2,4), (3,6): n=3, Σx=6, Σx²=14, Σy=12, Σy²=56, Σxy=28, giving Sxx=2,
                        // Syy=8, Sxy=4.
                        float sumxsumx = (float)(s_sumx2 - (Math.Pow((double)s_sumx, 2)) / s_regressTot);
                        float sumysumy = (float)(s_sumy2 - (Math.Pow((double)s_sumy, 2)) / s_regressTot);
                        float sumxsumy = s_sumxy - (s_sumx * s_sumy) / s_regressTot;

                        // Sxx near zero means the x values are all about equal, so no slope
                        // exists; R is set to 99, a value no true correlation can reach, and the
                        // method returns early.
                        if (Math.Abs(sumxsumx) < 0.000001)
                        {
                            s_regressionSlope = 0;
                            s_yIntercept = 0;
                            R = 99;
                            //no line generated...
                            return;
                        }
                        else
                        {
                            // In the example the slope is 4 / 2 = 2.
                            s_regressionSlope = sumxsumy / sumxsumx;
                        }
                        // Equal y values also set R to 99, but here the slope and intercept are
                        // still stored.
                        if (Math.Abs(sumysumy) < 0.000001)
                        {
                            //no line generated...
                            R = 99;
                        }
                        else
                        {
                            // Pearson correlation; in the example 4 / (√2 × √8) = 1.
                            R = (float)(sumxsumy / (Math.Sqrt((double)sumxsumx) * Math.Sqrt((double)sumysumy)));
                        }


                        // The line passes through the mean point: in the example 12/3 − 2 × 6/3 =
                        // 0.
                        s_yIntercept = (s_sumy / s_regressTot) - (s_regressionSlope) * (s_sumx / s_regressTot);
                    }
                }
            }
        }

        /// <summary>
        /// Callback signatures for reporting summary text, progress counts, completion totals and
        /// the current date of a SaTScan run.
        /// </summary>
        public delegate void ReportSummaryProgressMessageEventHandler(string summaryProgressMessage);
        public delegate void ReportProgressEventHandler(bool analyzingData, string progressMessage, long progressCount);
        public delegate void ReportCompletionEventHandler(bool analyzingData, long total);
        public delegate void ReportSaTScanProgressEventHandler(DateTime currentDate);


        /// <summary>
        /// Short codes naming date units; the setters are private and the class has no members that
        /// change them.
        /// </summary>
        public class DateVariableOptions
        {
            public static string Year { get; private set; } = "yyyy";
            public static string Month { get; private set; } = "m";
            public static string Week { get; private set; } = "w";
            public static string Day { get; private set; } = "d";
            public static string Quarter { get; private set; } = "q";
        }
    }
}
