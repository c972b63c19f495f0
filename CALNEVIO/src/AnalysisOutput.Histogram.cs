/*
 * Draws one bar chart into the Chart control it is given, for whichever result table is selected.
 * The work runs in three passes over the graph type string. The first pass finds the largest value
 * the chart will show, which picks the Y-axis scale. The second pass rebuilds the chart, sets
 * titles and axis labels, and decides whether there is anything to plot. The third pass runs only
 * when there is, and adds the bars together with breakpoint or quality-control strip lines,
 * confidence-interval error bars, or cluster colouring. Each pass relies on values the one before
 * it computes, such as the drug index and the date window, so they must run in this order.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Data.SQLite;
using System.Drawing;
using System.Linq;
using TorroTec;
using System.Windows.Forms.DataVisualization.Charting;
using Microsoft.VisualBasic.CompilerServices;
using Font = System.Drawing.Font;
using Microsoft.VisualBasic;
using Resources = TorroTec.TorroTec_Resources.Resources;
using Strings = Microsoft.VisualBasic.Strings;
using ErrObject = Microsoft.VisualBasic.ErrObject;
using FileSystem = Microsoft.VisualBasic.FileSystem;
using Information = Microsoft.VisualBasic.Information;
using DateAndTime = Microsoft.VisualBasic.DateAndTime;


namespace CALNEVIO
{
    partial class AnalysisOutput : TorroTec.FormTemplate
    {
        #region AnalysisOutput for Graphs

        /// <summary>
        /// theGraphType chooses the branch in every switch, and an unrecognised type matches no
        /// case, so it yields an empty chart. The meaning of theGraphSelectionNumber depends on
        /// that type. For test measurements it is the _risStats entry and the column of
        /// _drugQuantResults. For RIS STATS it is the measure, from 1 to 6. For the row cases it is
        /// a row index, and for the column cases it is a column index. graphSubType indexes
        /// RisSummaryColumnVariables. Both ref parameters are only read here.
        /// </summary>
        private void GraphHistogram(string graphDescription, ref string theGraphType, ref int theGraphSelectionNumber, Chart graphReference, int graphSubType = 0)
        {
            // Any exception goes to the catch at the end, which reports it. The chart can then be
            // left partly built, because it was cleared earlier in this try block.
            try
            {
                // currentDrug is the loop counter in every pass. Depending on the case it indexes
                // drugs, histogram bars, summary rows, columns or clusters.
                int currentDrug;
                float highValue;
                float tempNumber = 0F;
                int totalOrgs = 0;
                int orgCount = 0;
                string tempString = string.Empty;
                // i is set to the drug number in the first switch for test measurements, and the
                // later switches read it to find the test method. At the disk plotting step it is
                // reused as an X position.
                int i = 0;
                int j = 0;
                // startColumn and endColumn bound the date window that the second switch finds for
                // date-typed summary columns. The third switch reuses them to choose which bars to
                // plot and to shift cluster dates onto bar positions.
                int startColumn = 0;
                int endColumn = 0;
                int pointCount = 0;
                bool hasData = false;
                // iArray and jArray hold each cluster's first and last bar position, counted from
                // 1. They stay empty unless cluster information is retrieved.
                int[] iArray = [];
                int[] jArray = [];


                // A null or empty description gives the chart the title "None", so the Title
                // object always receives some text.
                if (string.IsNullOrEmpty(graphDescription))
                {
                    tempString = "None";
                }
                else
                {
                    tempString = graphDescription.Trim();
                }

                // Make sure char length is not more than chart is capable of holding.
                // Else, chart will crash.
                if (Strings.Len(tempString) > 65)
                {
                    // Strings.Left returns the whole string when it is shorter than the requested
                    // length, so this line cannot fail on short input.
                    tempString = Strings.Left(tempString, 77) + "...";
                }

                // highValue starts at zero and is raised only by the first switch. Its sole use
                // before plotting is to choose the Y-axis maximum and interval.
                highValue = 0;

                // Mapping a null graph type to an empty string lets the switch run without a null
                // check. Every case is then skipped and highValue stays 0, which gives the
                // smallest axis of 10.
                switch (theGraphType ?? "")
                {
                    case "TEST MEASUREMENTS":
                        {
                            // The selected _risStats entry gives the drug number. That number
                            // indexes s_analysisCurrentLabDrugs, and through it s_labDrugs, to
                            // find the drug's test method.
                            i = Conversions.ToShort(_risStats[theGraphSelectionNumber].DrugNum);
                            // The bar count depends on the test method, because NumBarsHistogram
                            // is indexed by the method enum. Disk, dilution and Etest histograms
                            // can therefore have different lengths.
                            var loopTo = Globals.s_analysisOptions.NumBarsHistogram[(int)Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[i].DrugNumber].TestMethod];
                            // The scan runs from bar 0 up to and including the bar count. The
                            // plotting loop further down reads only bars 1 to the bar count.
                            for (currentDrug = 0; currentDrug <= loopTo; currentDrug++)
                            {
                                // _drugQuantResults is indexed as [bar, selection]. Each cell
                                // holds the count or percentage for one histogram bar of the
                                // selected drug.
                                if (_drugQuantResults[currentDrug, theGraphSelectionNumber] > highValue)
                                {
                                    highValue = _drugQuantResults[currentDrug, theGraphSelectionNumber];
                                }
                            }

                            break;
                        }

                    case "RIS STATS":
                        {
                            // Entry 0 of _risStats is skipped here and in every later _risStats
                            // loop. If no drug has a tested isolate, the method returns before the
                            // chart is cleared, so the control keeps whatever it showed before and
                            // only _showGraph changes.
                            totalOrgs = _risStats.Skip(1).Where(s => s.NumTested > 0).Count();
                            if (totalOrgs == 0)
                            {
                                _showGraph = false;
                                return;
                            }

                            {
                                // Avoid closure capture issues.
                                var graphNum = theGraphSelectionNumber;
                                // The ref parameter is copied into a local because C# does not let
                                // a lambda capture a ref parameter. Selections 1 to 5 take RR, II,
                                // SSDD, SS and Unk. Every other selection takes NumTested.
                                highValue = _risStats.Skip(1).Max((Type_RisStats s) => graphNum == 1 ? s.RR :
                                                                                       graphNum == 2 ? s.II :
                                                                                       graphNum == 3 ? s.SSDD :
                                                                                       graphNum == 4 ? s.SS :
                                                                                       graphNum == 5 ? s.Unk :
                                                                                       s.NumTested);
                            }

                            break;
                        }

                    case "RIS SUMMARY ROWS":
                        {
                            // Walks one summary row across its drugs, from index 1 to the upper
                            // bound of DrugTested. Index 0 is never read.
                            var loopTo1 = Information.UBound(_risSummaryStats[theGraphSelectionNumber].DrugTested, 1);
                            for (currentDrug = 1; currentDrug <= loopTo1; currentDrug++)
                            {
                                // Presetting the susceptible figure means that a column variable
                                // which matches none of the cases below still produces a value for
                                // this drug.
                                tempNumber = _risSummaryStats[theGraphSelectionNumber].Susceptible[currentDrug];
                                // graphSubType selects which summary percentage is charted, for
                                // example resistant or wild-type. The same mapping is repeated in
                                // the column variant and in both plotting branches.
                                switch (Globals.Analysis.RisSummaryColumnVariables[graphSubType])
                                {
                                    case SusceptibilitySummaryTypes.SusceptiblePercent:
                                        tempNumber = _risSummaryStats[theGraphSelectionNumber].Susceptible[currentDrug];
                                        break;

                                    case SusceptibilitySummaryTypes.ResistantPercent:
                                        tempNumber = _risSummaryStats[theGraphSelectionNumber].Resistant[currentDrug];
                                        break;

                                    case SusceptibilitySummaryTypes.NonSusceptiblePercent:
                                        tempNumber = _risSummaryStats[theGraphSelectionNumber].NonSusceptible[currentDrug];
                                        break;

                                    case SusceptibilitySummaryTypes.NonResistantPercent:
                                        tempNumber = _risSummaryStats[theGraphSelectionNumber].NonResistant[currentDrug];
                                        break;

                                    case SusceptibilitySummaryTypes.IntermediatePercent:
                                        tempNumber = _risSummaryStats[theGraphSelectionNumber].Intermediate[currentDrug];
                                        break;

                                    case SusceptibilitySummaryTypes.SusceptibleDDPercent:
                                        tempNumber = _risSummaryStats[theGraphSelectionNumber].SusceptibleDoseDependent[currentDrug];
                                        break;

                                    case SusceptibilitySummaryTypes.WildTypePercent:
                                        tempNumber = _risSummaryStats[theGraphSelectionNumber].WildType[currentDrug];
                                        break;

                                    case SusceptibilitySummaryTypes.NonWildTypePercent:
                                        tempNumber = _risSummaryStats[theGraphSelectionNumber].NonWildType[currentDrug];
                                        break;
                                }

                                if (tempNumber > highValue)
                                {
                                    highValue = tempNumber;
                                }
                            }

                            break;
                        }

                    case "RIS SUMMARY COLUMNS":
                        {
                            // In the column variant the drug column is fixed by
                            // theGraphSelectionNumber. The loop walks the summary rows from 1
                            // upward, so currentDrug is a row index here.
                            var loopTo2 = Information.UBound(_risSummaryStats, 1);
                            for (currentDrug = 1; currentDrug <= loopTo2; currentDrug++)
                            {
                                switch (Globals.Analysis.RisSummaryColumnVariables[graphSubType])
                                {
                                    case SusceptibilitySummaryTypes.SusceptiblePercent:
                                        tempNumber = _risSummaryStats[currentDrug].Susceptible[theGraphSelectionNumber];
                                        break;

                                    case SusceptibilitySummaryTypes.ResistantPercent:
                                        tempNumber = _risSummaryStats[currentDrug].Resistant[theGraphSelectionNumber];
                                        break;

                                    case SusceptibilitySummaryTypes.NonSusceptiblePercent:
                                        tempNumber = _risSummaryStats[currentDrug].NonSusceptible[theGraphSelectionNumber];
                                        break;

                                    case SusceptibilitySummaryTypes.NonResistantPercent:
                                        tempNumber = _risSummaryStats[currentDrug].NonResistant[theGraphSelectionNumber];
                                        break;

                                    case SusceptibilitySummaryTypes.IntermediatePercent:
                                        tempNumber = _risSummaryStats[currentDrug].Intermediate[theGraphSelectionNumber];
                                        break;

                                    case SusceptibilitySummaryTypes.SusceptibleDDPercent:
                                        tempNumber = _risSummaryStats[currentDrug].SusceptibleDoseDependent[theGraphSelectionNumber];
                                        break;

                                    case SusceptibilitySummaryTypes.WildTypePercent:
                                        tempNumber = _risSummaryStats[currentDrug].WildType[theGraphSelectionNumber];
                                        break;

                                    case SusceptibilitySummaryTypes.NonWildTypePercent:
                                        tempNumber = _risSummaryStats[currentDrug].NonWildType[theGraphSelectionNumber];
                                        break;
                                }

                                if (tempNumber > highValue)
                                {
                                    highValue = tempNumber;
                                }
                            }

                            break;
                        }

                    case "ISOLATE SUMMARY ROWS":
                    case "PROFILE SUMMARY ROWS":
                        {
                            // Scans one line-list summary row across its columns from index 1. The
                            // plotting pass for rows starts at column 0 instead.
                            var loopTo3 = Information.UBound(_lineListSummary[theGraphSelectionNumber].ColumnData, 1);
                            for (currentDrug = 1; currentDrug <= loopTo3; currentDrug++)
                            {
                                tempNumber = _lineListSummary[theGraphSelectionNumber].ColumnData[currentDrug];

                                if (tempNumber > highValue)
                                {
                                    highValue = tempNumber;
                                }
                            }

                            break;
                        }

                    case "ISOLATE SUMMARY COLUMNS":
                    case "PROFILE SUMMARY COLUMNS":
                        {
                            // Scans every summary row from 1 upward at the selected column, to
                            // find the tallest bar in that column.
                            var loopTo4 = Information.UBound(_lineListSummary, 1);
                            for (currentDrug = 1; currentDrug <= loopTo4; currentDrug++)
                            {
                                tempNumber = _lineListSummary[currentDrug].ColumnData[theGraphSelectionNumber];

                                if (tempNumber > highValue)
                                {
                                    highValue = tempNumber;
                                }
                            }

                            break;
                        }
                }

                // Clear graph space
                graphReference.Titles.Clear();
                // Removing the old series, chart areas and legends ensures that index 0 and the
                // default names below refer to the newly added objects, not to leftovers from the
                // previous graph.
                graphReference.Series.Clear();
                graphReference.ChartAreas.Clear();
                graphReference.Legends.Clear();
                // Visibility follows _showGraph as it stands at this point. The early return for
                // RIS STATS with no tested drugs leaves before reaching this line.
                graphReference.Visible = _showGraph;
                graphReference.BringToFront();

                // Set these to false now, and then only enable those that have associated legends
                graphReference.Legends.Add(DefaultLegend);
                // The legend starts hidden. Only the strip-line branches, when they actually add a
                // marker, and the RIS STATS branch switch it on.
                graphReference.Legends[DefaultLegend].Enabled = false;

                // Add the default series.
                graphReference.Series.Add(DefaultSeries);

                // Add the chart area.
                graphReference.ChartAreas.Add(DefaultChartArea);
                // Series 0 is the default series. Navy is the base bar colour, and the cluster
                // branch later sets each point to navy or dark red explicitly.
                graphReference.Series[0].Color = Color.Navy;

                // The group box captions depend on the study type of the analysis, not on the
                // graph type. A study type not listed here leaves the captions unchanged.
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                        {
                            RowVariableGroupBox.Text = "RIS"; // this only uses the code, so required to be standard
                            ColumnVariableGroupBox.Text = Resources.TestMeasurements;
                            break;
                        }

                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            RowVariableGroupBox.Text = Resources.ResistanceProfile;
                            ColumnVariableGroupBox.Text = Resources.Columns;
                            break;
                        }

                    case AnalysisStudyTypes.SusceptibilitySummary:
                        {
                            RowVariableGroupBox.Text = Resources.Rows;
                            ColumnVariableGroupBox.Text = Resources.Antibiotics;
                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        {
                            RowVariableGroupBox.Text = Resources.Rows;
                            ColumnVariableGroupBox.Text = Resources.Columns;
                            break;
                        }
                }

                // These settings are shared by every graph type. An X interval of 1 gives each
                // category bar its own label, and the Y axis always starts at zero.
                var chartArea = graphReference.ChartAreas[0];
                chartArea.AxisX.MajorGrid.Enabled = false;
                chartArea.AxisY.MajorGrid.Enabled = false;
                chartArea.AxisX.Interval = 1d;
                chartArea.AxisY.Minimum = 0d;

                // The Y maximum is the first fixed step that is at least highValue: 10, 20, 60,
                // 100, 500, 1000, 5000 or 10000. For example, a highValue of 73 gives an axis from
                // 0 to 100. Only the first three steps set a major interval. The larger steps set
                // the minor tick interval to 5 and leave the major interval to the chart.
                if (highValue <= 10)
                {
                    chartArea.AxisY.Maximum = 10d;
                    chartArea.AxisY.Interval = 5d;
                }
                else if (highValue <= 20)
                {
                    chartArea.AxisY.Maximum = 20d;
                    chartArea.AxisY.Interval = 5d;
                }
                else if (highValue <= 60)
                {
                    chartArea.AxisY.Maximum = 60d;
                    chartArea.AxisY.Interval = 10d;
                }
                else if (highValue <= 100d)
                {
                    chartArea.AxisY.Maximum = 100d;
                    chartArea.AxisY.MinorTickMark.Interval = 5d;
                }
                else if (highValue <= 500d)
                {
                    chartArea.AxisY.Maximum = 500d;
                    chartArea.AxisY.MinorTickMark.Interval = 5d;
                }
                else if (highValue <= 1000d)
                {
                    chartArea.AxisY.Maximum = 1000d;
                    chartArea.AxisY.MinorTickMark.Interval = 5d;
                }
                else if (highValue <= 5000d)
                {
                    chartArea.AxisY.Maximum = 5000d;
                    chartArea.AxisY.MinorTickMark.Interval = 5d;
                }
                else if (highValue <= 10000d)
                {
                    chartArea.AxisY.Maximum = 10000d;
                    chartArea.AxisY.MinorTickMark.Interval = 5d;
                }
                else if (highValue <= 100000d)
                {
                    // From 10,000 up to 100,000 the maximum is rounded up to the next multiple of
                    // 10,000. For example, 23,400 % 10,000 = 3,400, so 6,600 is added, giving
                    // 30,000. An exact multiple such as 40,000 is kept as it is.
                    j = Convert.ToInt32(highValue);
                    if (j % 10000 != 0) j += 10000 - (j % 10000);

                    chartArea.AxisY.Maximum = j;
                }
                else if (highValue <= 1000000d)
                {
                    // From 100,000 up to 1,000,000 the value is rounded up to a multiple of
                    // 100,000, so 250,001 becomes 300,000. Above 1,000,000 no branch matches, so
                    // the chart keeps its automatic maximum.
                    j = Convert.ToInt32(highValue);
                    if (j % 100000 != 0) j += 100000 - (j % 100000);

                    chartArea.AxisY.Maximum = j;
                }

                hasData = false;
                // The second switch sets titles and axis labels and decides hasData, but it adds
                // no points. Plotting waits until hasData is known.
                switch (theGraphType ?? "")
                {
                    case "TEST MEASUREMENTS":
                        {
                            graphReference.Titles.Clear();
                            // Every case clears the titles before adding its own 18-point bold
                            // navy title, so only one title is ever shown.
                            graphReference.Titles.Add(new Title(tempString, Docking.Top, new System.Drawing.Font("Microsoft Sans Serif", 18F, FontStyle.Bold), Color.Navy));

                            // RISCounts switches the Y label between a percentage and a count,
                            // matching the kind of value stored in the histogram cells.
                            if (!Globals.s_analysisOptions.RISCounts)
                            {
                                chartArea.AxisY.Title = "%";
                            }
                            else
                            {
                                chartArea.AxisY.Title = Resources.Number;
                            }

                            // An interval offset of 1 shifts where the X-axis grid and labels
                            // start relative to the axis minimum.
                            graphReference.ChartAreas[0].AxisX.IntervalOffset = 1d;
                            // For disk tests the X axis is the zone diameter in millimetres. It
                            // runs from 5 to HighDiskValue + 2, which fits the bars plotted later
                            // at bar number + 5. For example, a HighDiskValue of 40 gives an axis
                            // from 5 to 42.
                            if (Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[i].DrugNumber].TestMethod == TorroTec.Drug.TestCodes.MethodDisk)
                            {
                                // PointWidth is the chart's custom property for bar width as a
                                // fraction of the category spacing. Disk bars are drawn wider than
                                // the bars on the logarithmic MIC axis.
                                graphReference.Series[DefaultSeries]["PointWidth"] = "0.80";
                                chartArea.AxisX.Title = $"{Resources.ZoneOfInhibition} ({TorroTec.Properties.Resources.NonTranslatedResources.Millimeter})";
                                // hasData here depends only on the configured bar count for the
                                // method, not on the cell values. An all-zero histogram therefore
                                // still gets its axes and markers.
                                hasData = (Globals.s_analysisOptions.NumBarsHistogram[(int)Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[i].DrugNumber].TestMethod] + 3) > 0;
                                chartArea.AxisX.Minimum = 5d;
                                chartArea.AxisX.Maximum = Globals.s_analysisOptions.HighDiskValue + 2;
                            }
                            else
                            {
                                graphReference.Series[DefaultSeries]["PointWidth"] = "0.40";
                                chartArea.AxisX.Title = $"{Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[i].DrugNumber].TestMethod]} ({TorroTec.Properties.Resources.NonTranslatedResources.MicrogramsPerMilliliter})";
                                hasData = (Globals.s_analysisOptions.NumBarsHistogram[(int)Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[i].DrugNumber].TestMethod] + 3) > 0;

                                // The MIC axis extends two doublings beyond the configured low and
                                // high values. For example, if RoundedLog2 gives 6 for a
                                // HighMicValue of 64, the maximum is 2^8 = 256. In the same way,
                                // an exponent of -2 for the low value gives a minimum of 2^-4.
                                decimal temp = Convert.ToDecimal(Math.Pow(2d, (double)(modMiscellaneous.RoundedLog2(Convert.ToDecimal(Globals.s_analysisOptions.LowMicValue)) - 2m)));
                                decimal tempTwo = Convert.ToDecimal(Math.Pow(2d, (double)(modMiscellaneous.RoundedLog2(Convert.ToDecimal(Globals.s_analysisOptions.HighMicValue)) + 2m)));

                                chartArea.AxisX.Minimum = (double)temp;
                                chartArea.AxisX.Maximum = (double)tempTwo;
                            }

                            break;
                        }

                    case "RIS STATS":
                        {
                            graphReference.Titles.Clear();
                            graphReference.Titles.Add(new Title(tempString, Docking.Top, new Font("Microsoft Sans Serif", 18F, FontStyle.Bold), Color.Navy));

                            // Selection 6 charts the number tested, so its axis always reads as a
                            // count, even when percentages are chosen.
                            if (!Globals.s_analysisOptions.RISCounts)
                            {
                                if (theGraphSelectionNumber != 6)
                                    chartArea.AxisY.Title = "%";
                                else
                                    chartArea.AxisY.Title = Resources.Number;
                            }
                            else
                            {
                                chartArea.AxisY.Title = Resources.Number;
                            }

                            // totalOrgs is always above zero at this point, because the first
                            // switch returned when it was zero.
                            hasData = totalOrgs > 0;
                            chartArea.AxisX.Title = Resources.Antibiotic;

                            break;
                        }

                    case "RIS SUMMARY ROWS":
                        {
                            graphReference.Titles.Clear();
                            graphReference.Titles.Add(new Title(tempString, Docking.Top, new Font("Microsoft Sans Serif", 18F, FontStyle.Bold), Color.Navy));

                            if (!Globals.s_analysisOptions.RISCounts)
                            {
                                chartArea.AxisY.Title = "%";
                            }
                            else
                            {
                                chartArea.AxisY.Title = Resources.Number;
                            }

                            // A single space keeps an empty X-axis title, because the drug codes
                            // on the bars already name the categories.
                            chartArea.AxisX.Title = " ";

                            // The row has data as soon as any one of its drugs has at least one
                            // tested isolate. The loop stops at the first such drug.
                            var loopTo5 = Information.UBound(_risSummaryStats[theGraphSelectionNumber].DrugTested, 1);
                            for (currentDrug = 1; currentDrug <= loopTo5; currentDrug++)
                            {
                                if (_risSummaryStats[theGraphSelectionNumber].NumTestedByDrug[currentDrug] > 0)
                                {
                                    hasData = true;
                                    break;
                                }
                            }

                            break;
                        }

                    case "RIS SUMMARY COLUMNS":
                        {
                            graphReference.Titles.Clear();
                            graphReference.Titles.Add(new Title(tempString, Docking.Top, new Font("Microsoft Sans Serif", 18F, FontStyle.Bold), Color.Navy));

                            if (!Globals.s_analysisOptions.RISCounts)
                            {
                                chartArea.AxisY.Title = "%";
                            }
                            else
                            {
                                chartArea.AxisY.Title = Resources.Number;
                            }

                            // hasData is true whenever at least one summary row exists beyond
                            // index 0. The cell values are not checked.
                            hasData = Information.UBound(_risSummaryStats, 1) > 0;
                            chartArea.AxisX.Title = " ";

                            break;
                        }

                    case "ISOLATE SUMMARY ROWS":
                    case "PROFILE SUMMARY ROWS":
                        {
                            // Profile and isolate summaries each use their own ByIsolate option to
                            // label the Y axis as a number of isolates or a number of patients.
                            if (theGraphType == "PROFILE SUMMARY ROWS")
                            {
                                graphReference.Titles.Clear();
                                graphReference.Titles.Add(new Title(tempString, Docking.Top, new Font("Microsoft Sans Serif", 18F, FontStyle.Bold), Color.Navy));

                                if (!Globals.s_analysisOptions.ProfileSummaryByIsolate)
                                {
                                    chartArea.AxisY.Title = Resources.NumberOfPatients;
                                }
                                else
                                {
                                    chartArea.AxisY.Title = Resources.NumberOfIsolates;
                                }
                            }
                            else
                            {
                                graphReference.Titles.Clear();
                                graphReference.Titles.Add(new Title(tempString, Docking.Top, new Font("Microsoft Sans Serif", 18F, FontStyle.Bold), Color.Navy));

                                if (!Globals.s_analysisOptions.LineListSummaryByIsolate)
                                {
                                    chartArea.AxisY.Title = Resources.NumberOfPatients;
                                }
                                else
                                {
                                    chartArea.AxisY.Title = Resources.NumberOfIsolates;
                                }
                            }

                            // For profile rows the title just added is replaced by one prefixed
                            // with the profile label. The earlier branch still supplies the Y-axis
                            // title.
                            if (theGraphType == "PROFILE SUMMARY ROWS")
                            {
                                graphReference.Titles.Clear();
                                graphReference.Titles.Add(new Title(Resources.Profile + ": " + tempString, Docking.Top, new Font("Microsoft Sans Serif", 18F, FontStyle.Bold), Color.Navy));
                            }

                            chartArea.AxisX.Title = " ";

                            // For date-typed columns the plotted range is continuous from the
                            // first non-zero column to the last. Zero-count periods inside that
                            // span appear as empty bars instead of being dropped.
                            if (_summaryColumnFieldType == FieldTypes.Date_)
                            {
                                startColumn = 0;
                                // These defaults are kept for a row whose columns are all zero:
                                // start at column 0 and end at the last column. For ColumnData
                                // [0,0,3,0,5,0], the scans find start 2 and end 4, so columns 2, 3
                                // and 4 are plotted.
                                endColumn = Information.UBound(_lineListSummary[1].ColumnData, 1);

                                // Find the starting date (lowest date) by counting the number of columns until the index is greater than zero.
                                var loopTo6 = Information.UBound(_lineListSummary[1].ColumnData, 1);
                                // The upper bound is taken from summary row 1, on the
                                // understanding that every summary row has the same number of
                                // columns.
                                for (currentDrug = 0; currentDrug <= loopTo6; currentDrug++)
                                {
                                    if (_lineListSummary[theGraphSelectionNumber].ColumnData[currentDrug] > 0)
                                    {
                                        startColumn = currentDrug;
                                        break;
                                    }
                                }

                                // Find the ending date (highest date) value by counting backwards from max until the index has a value.
                                currentDrug = Information.UBound(_lineListSummary[1].ColumnData, 1);
                                // Scanning backwards from the last column finds the latest
                                // non-zero period. It stops at the first hit.
                                for (; currentDrug >= 0; currentDrug += -1)
                                {
                                    if (_lineListSummary[theGraphSelectionNumber].ColumnData[currentDrug] > 0)
                                    {
                                        endColumn = currentDrug;
                                        break;
                                    }
                                }
                            }

                            // The loop stops at the first column that would be plotted. With date
                            // columns the default window from 0 to the last column always contains
                            // one, so hasData is true even for an all-zero row.
                            hasData = false;
                            var loopTo7 = Information.UBound(_lineListSummary[1].ColumnData, 1);
                            for (currentDrug = 0; currentDrug <= loopTo7; currentDrug++)
                            {
                                var addValue = false;

                                if (_summaryColumnFieldType == FieldTypes.Date_)
                                {
                                    // Dates have to be handled separately because the index 
                                    // value is never zero because each value represents a span of time.
                                    if (currentDrug >= startColumn && currentDrug <= endColumn)
                                    {
                                        hasData = true;
                                        addValue = true;
                                    }
                                }
                                else
                                {
                                    if (_lineListSummary[theGraphSelectionNumber].ColumnData[currentDrug] > 0)
                                    {
                                        hasData = true;
                                        addValue = true;
                                    }
                                }

                                if (addValue) break;
                            }

                            break;
                        }

                    case "ISOLATE SUMMARY COLUMNS":
                    case "PROFILE SUMMARY COLUMNS":
                        {
                            graphReference.Titles.Clear();
                            graphReference.Titles.Add(new Title(tempString, Docking.Top, new Font("Microsoft Sans Serif", 18F, FontStyle.Bold), Color.Navy));


                            if (theGraphType == "PROFILE SUMMARY COLUMNS")
                            {
                                if (Globals.s_analysisOptions.ProfileSummaryByIsolate)
                                {
                                    chartArea.AxisY.Title = Resources.NumberOfIsolates;
                                }
                                else
                                {
                                    chartArea.AxisY.Title = Resources.NumberOfPatients;
                                }
                            }
                            else
                            {
                                if (Globals.s_analysisOptions.LineListSummaryByIsolate)
                                {
                                    chartArea.AxisY.Title = Resources.NumberOfIsolates;
                                }
                                else
                                {
                                    chartArea.AxisY.Title = Resources.NumberOfPatients;
                                }
                            }

                            var loopTo8 = Information.UBound(_lineListSummary, 1);
                            for (currentDrug = 1; currentDrug <= loopTo8; currentDrug++)
                            {
                                if (_lineListSummary[currentDrug].ColumnData[theGraphSelectionNumber] > 0)
                                {
                                    hasData = true;
                                    break;
                                }
                            }

                            break;
                        }
                }


                // When hasData is false, the chart keeps its cleared series, titles and axis scale
                // but shows no bars.
                if (hasData)
                {
                    // The default series takes the chart title as its legend text, so the legend
                    // names the data being shown.
                    graphReference.Series[DefaultSeries].LegendText = tempString;
                    switch (theGraphType ?? "")
                    {
                        case "TEST MEASUREMENTS":
                            {
                                var chartAreaAxisX = graphReference.ChartAreas[0].AxisX;
                                // GetCurrentBreakpoints fills these values through its ref
                                // arguments. Any value left at zero is treated below as missing,
                                // and its marker is not drawn.
                                float breakpointS = 0f, breakpointR = 0f, qcLo = 0f, qcHi = 0f;
                                // The _risStats entry here comes from the test-measurement list's
                                // selected index, mapped through _currentRisStatsIndexFromList. It
                                // is not looked up from theGraphSelectionNumber.
                                int risStatsIndex = _currentRisStatsIndexFromList[GraphSelectionTestMeasurements.SelectedIndex];

                                short drugNum = Conversions.ToShort(_risStats[risStatsIndex].DrugNum);
                                int bpDrugNum = Conversions.ToInteger(_risStats[risStatsIndex].BreakpointDrugNumber);
                                GetCurrentBreakpoints(ref bpDrugNum, ref breakpointS, ref breakpointR, ref qcLo, ref qcHi);

                                // The method is read once, before the loop. The disk branch
                                // overwrites i with an X position, so a later lookup through i
                                // would find the wrong drug.
                                var method = Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[i].DrugNumber].TestMethod;
                                int numBars = Globals.s_analysisOptions.NumBarsHistogram[(int)method];

                                // Bars are plotted from 1 to the bar count. Bar 0, which the first
                                // pass scanned, is never drawn.
                                for (currentDrug = 1; currentDrug <= numBars; currentDrug++)
                                {
                                    if (method == TorroTec.Drug.TestCodes.MethodDisk)
                                    {
                                        // highValue is reused to hold this bar's value, since the
                                        // axis scale has already been chosen.
                                        highValue = _drugQuantResults[currentDrug, theGraphSelectionNumber];
                                        if (highValue > 0)
                                        {
                                            // A disk bar k is drawn at x = k + 5, so bar 1 sits at
                                            // 6 mm, just inside the axis minimum of 5. Bars with a
                                            // value of zero are skipped.
                                            i = currentDrug + 5;
                                            var thisDataPoint = new DataPoint((double)i, highValue);
                                            graphReference.Series[DefaultSeries].Points.Add(thisDataPoint);
                                        }
                                    }
                                    else if
                                        (method == TorroTec.Drug.TestCodes.MethodDilution ||
                                         method == TorroTec.Drug.TestCodes.Etest)
                                    {
                                        // The point starts with no X value. It is added to the
                                        // series only if one of the branches below sets a positive
                                        // X.
                                        DataPoint thisDataPoint = new();

                                        decimal forceValue = 0.0M;
                                        decimal quantValue = Convert.ToDecimal(_drugQuantResults[currentDrug, theGraphSelectionNumber]);
                                        if (quantValue > decimal.Zero)
                                        {
                                            // The X position is the concentration text for this
                                            // bar in s_micUsualValues, parsed with
                                            // DefaultUICulture. The parsed value is plotted
                                            // directly, and the logarithmic axis spaces it.
                                            if (Decimal.TryParse(Globals.s_micUsualValues[currentDrug],
                                                                 System.Globalization.NumberStyles.Number,
                                                                 DefaultUICulture,
                                                                 out forceValue))
                                            {
                                                thisDataPoint.SetValueXY(forceValue, quantValue);
                                            }
                                            else if (currentDrug == 1)
                                            {
                                                // When the text does not parse, the first bar goes
                                                // one doubling below the low MIC value, in the "<="
                                                // bin. For example, an exponent of -2 places it at
                                                // 2^-3.
                                                forceValue = Convert.ToDecimal(Math.Pow(2d,
                                                                                        (double)(modMiscellaneous.RoundedLog2(Convert.ToDecimal(Globals.s_analysisOptions.LowMicValue)) -
                                                                                        decimal.One)));
                                                thisDataPoint.SetValueXY(forceValue, quantValue);
                                            }
                                            else if (currentDrug == numBars)
                                            {
                                                // The last bar goes one doubling above the high MIC
                                                // value, in the ">" bin. For example, an exponent of
                                                // 6 places it at 2^7 = 128.
                                                forceValue = Convert.ToDecimal(Math.Pow(2d,
                                                                                        (double)(modMiscellaneous.RoundedLog2(Convert.ToDecimal(Globals.s_analysisOptions.HighMicValue)) +
                                                                                        decimal.One)));
                                                thisDataPoint.SetValueXY(forceValue, quantValue);
                                            }

                                            // Any other bar whose text fails to parse keeps an X
                                            // value of 0 and is dropped. A logarithmic axis cannot
                                            // place zero.
                                            if (thisDataPoint.XValue > 0)
                                            {
                                                graphReference.Series[DefaultSeries].Points.Add(thisDataPoint);
                                            }
                                        }
                                    }
                                }

                                // Display "strip lines" for breakpoints and quality control ranges.
                                if (method == TorroTec.Drug.TestCodes.MethodDisk)
                                {
                                    // Custom labels replace the automatic ones, with one slot per
                                    // millimetre from Minimum + 1 to Maximum - 1. With an axis
                                    // from 5 to 42, the slots run from 6 to 41, but only even
                                    // values get text, and the last slot reads ">40".
                                    int firstLabel = Convert.ToInt32(chartAreaAxisX.Minimum + 1d);
                                    int lastLabel = Convert.ToInt32(chartAreaAxisX.Maximum - 1d);
                                    for (int labelValue = firstLabel; labelValue <= lastLabel; labelValue++)
                                    {
                                        CustomLabel tempLabel = new()
                                        {
                                            FromPosition = labelValue - 0.5,
                                            ToPosition = labelValue + 0.5
                                        };

                                        // The last slot shows ">" and one less than its own value,
                                        // marking it as the open-ended top bin.
                                        if (labelValue == lastLabel)
                                            tempLabel.Text = string.Format(">{0}", labelValue - 1);
                                        else if (labelValue % 2 == 0)
                                            tempLabel.Text = labelValue.ToString();

                                        chartAreaAxisX.CustomLabels.Add(tempLabel);
                                    }

                                    // Show the Quality Control/Breakpoints Markers
                                    if (Globals.s_analysisOptions.HistogramQCLines)
                                    {
                                        // QC markers and breakpoint markers are alternatives. The
                                        // HistogramQCLines option shows the QC range and hides the
                                        // breakpoints, and the other branch does the reverse.
                                        var bAddedQC = false;
                                        if (qcLo > 0f)
                                        {
                                            // The lower QC line is drawn only when there is no
                                            // upper limit, or when the upper limit is above the
                                            // lower one. An Interval of 0 makes a StripLine appear
                                            // once instead of repeating.
                                            if (qcHi == 0f || qcHi > qcLo)
                                            {
                                                // Offsetting by -0.5 puts the line on the left edge
                                                // of the lower limit's bar. For example, a QC range
                                                // of 25 to 31 gives lines at 24.5 and 31.5, which
                                                // enclose every bar in the range.
                                                chartAreaAxisX.StripLines.Add(
                                                    new StripLine()
                                                    {
                                                        Interval = 0,
                                                        BackColor = Color.Red,
                                                        IntervalOffset = qcLo - 0.5,
                                                        StripWidth = BreakpointVerticalBarStripWidth
                                                    });
                                                bAddedQC = true;
                                            }
                                        }

                                        // The upper QC line is drawn whenever an upper limit
                                        // exists, at the right edge of that bar, which is +0.5.
                                        if (qcHi > 0f)
                                        {
                                            chartAreaAxisX.StripLines.Add(new StripLine()
                                            {
                                                Interval = 0,
                                                BackColor = Color.Red,
                                                IntervalOffset = qcHi + 0.5,
                                                StripWidth = BreakpointVerticalBarStripWidth
                                            });
                                            bAddedQC = true;
                                        }

                                        // The legend gets an entry only when a line was actually
                                        // drawn and the user asked for legends. This keeps a red
                                        // legend swatch from appearing with nothing red on the
                                        // chart.
                                        if (Globals.s_analysisOptions.HistogramShowLegend && bAddedQC)
                                        {
                                            // The legend text joins the quality-control label and
                                            // the configured QC strain with HyphenSpacer.
                                            graphReference.Legends[DefaultLegend].CustomItems.Add(new LegendItem(string.Join(TorroTec.TextConstants.HyphenSpacer, new string[] { Resources.QualityControl, Globals.s_analysisOptions.HistogramQCStrain }), Color.Red, string.Empty));
                                            graphReference.Legends[DefaultLegend].Enabled = true;
                                        }
                                    }
                                    else
                                    {
                                        var bAdded = false;
                                        if (breakpointS > 0f)
                                        {
                                            // The S line is drawn only when there is no R value,
                                            // or when R is above S. It sits on the left edge of
                                            // the S bar, and the R line on the right edge of the R
                                            // bar.
                                            if (breakpointR == 0f || breakpointR > breakpointS)
                                            {
                                                chartAreaAxisX.StripLines.Add(
                                                    new StripLine()
                                                    {
                                                        Interval = 0,
                                                        BackColor = Color.Red,
                                                        IntervalOffset = breakpointS - 0.5,
                                                        StripWidth = BreakpointVerticalBarStripWidth
                                                    });

                                                bAdded = true;
                                            }
                                        }

                                        if (breakpointR > 0f)
                                        {
                                            chartAreaAxisX.StripLines.Add(new StripLine()
                                            {
                                                Interval = 0,
                                                BackColor = Color.Red,
                                                IntervalOffset = breakpointR + 0.5,
                                                StripWidth = BreakpointVerticalBarStripWidth
                                            });
                                            bAdded = true;
                                        }

                                        if (Globals.s_analysisOptions.HistogramShowLegend && bAdded)
                                        {
                                            graphReference.Legends[DefaultLegend].CustomItems.Add(new LegendItem(Resources.Breakpoints, Color.Red, string.Empty));

                                            graphReference.Legends[DefaultLegend].Enabled = true;
                                        }
                                    }
                                }
                                else if (method == TorroTec.Drug.TestCodes.MethodDilution ||
                                         method == TorroTec.Drug.TestCodes.Etest)
                                {
                                    // The eTEST, dilution, and agar dilution method categories are logarithmically scaled.
                                    // Adjust the axis labels accordingly. (graphReference.ChartAreas[0].AxisX.CustomLabels)

                                    double halfDilutionAdjust = (double)modMiscellaneous.RoundedLog2(new decimal(5, 0, 0, false, 1));     // 0.50m
                                    // halfDilutionAdjust sets how far each custom label extends on
                                    // either side of its integer exponent, taken from RoundedLog2
                                    // of 0.5.
                                    double dilutionAdjust;
                                    // dilutionAdjust is the distance, in exponent units, that a
                                    // marker sits from its breakpoint exponent.
                                    // DoNotRoundHalfDilutions pulls the marker closer to the
                                    // breakpoint: 0.2 instead of 0.7.
                                    if (Globals.s_analysisOptions.DoNotRoundHalfDilutions)
                                        dilutionAdjust = 0.2d;
                                    else
                                        dilutionAdjust = 0.7d;

                                    // Create the custom labels around each integer (0,1,2,3,4,5,6,7,8,...).
                                    double jStart = (double)(modMiscellaneous.RoundedLog2(Convert.ToDecimal(Globals.s_analysisOptions.LowMicValue)) - decimal.One);
                                    // The label exponents run from one below the low MIC exponent
                                    // to one above the high one, which matches the forced
                                    // positions of the first and last bars.
                                    double jStop = (double)(modMiscellaneous.RoundedLog2(Convert.ToDecimal(Globals.s_analysisOptions.HighMicValue)) + decimal.One);
                                    // Labels are placed at integer exponents because the axis is
                                    // made base-2 logarithmic below. For example, with exponents
                                    // -2 and 6 for 0.25 and 64, the labels run from "<=0.125" at
                                    // -3 to ">64" at 7.
                                    for (double j1 = jStart; j1 <= jStop; j1++)
                                    {
                                        CustomLabel tempLabel = new()
                                        {
                                            FromPosition = j1 - halfDilutionAdjust,
                                            ToPosition = j1 + halfDilutionAdjust
                                        };

                                        // The end labels are open bins. The first shows "<=" and
                                        // its own value, and the last shows ">" and the value one
                                        // doubling lower, so the top bin reads as above the
                                        // highest tested concentration.
                                        if (j1 == jStart)
                                            tempLabel.Text = string.Format("<={0}", (Math.Pow(2, j1)).ToString("0.###"));
                                        else if (j1 == jStop)
                                            tempLabel.Text = string.Format(">{0}", (Math.Pow(2, j1 - 1)).ToString("0.###"));
                                        else
                                            tempLabel.Text = (Math.Pow(2, j1)).ToString("0.###");

                                        chartAreaAxisX.CustomLabels.Add(tempLabel);
                                    }

                                    // A base-2 logarithmic axis gives every doubling of
                                    // concentration the same width, so the bars placed at their
                                    // concentrations fall evenly spaced.
                                    chartAreaAxisX.IsLogarithmic = true;
                                    chartAreaAxisX.LogarithmBase = 2d;

                                    // Show the Quality Control/Breakpoints Markers
                                    if (Globals.s_analysisOptions.HistogramQCLines)
                                    {
                                        var bAddedQC = false;
                                        if (qcLo > 0f)
                                        {
                                            // On the dilution scale the lower QC line is drawn
                                            // only when there is no upper limit or the two
                                            // exponents differ by more than one. For example,
                                            // exponents -1 and 1 for 0.5 and 2 give a difference
                                            // of 2, so the line is drawn. Limits of 1 and 2 give a
                                            // difference of 1, so it is not.
                                            if (qcHi == 0f ||
                                                modMiscellaneous.RoundedLog2(Convert.ToDecimal(qcHi)) - modMiscellaneous.RoundedLog2(Convert.ToDecimal(qcLo)) > decimal.One)
                                            {
                                                // create LAB_QC_QC_LO vertical bar
                                                qcLo = (float)modMiscellaneous.RoundedLog2(Convert.ToDecimal(qcLo));
                                                // The limit has been turned into its exponent, so
                                                // the strip sits dilutionAdjust to the right of the
                                                // lower QC bar. The upper line sits the same
                                                // distance to the left of its bar.
                                                chartAreaAxisX.StripLines.Add(
                                                    new StripLine()
                                                    {
                                                        Interval = 0,
                                                        BackColor = Color.Red,
                                                        IntervalOffset = qcLo + dilutionAdjust,
                                                        StripWidth = BreakpointVerticalBarStripWidth
                                                    });
                                                bAddedQC = true;
                                            }
                                        }

                                        // The upper QC line is drawn whenever an upper limit
                                        // exists, converted to its exponent in the same way as the
                                        // lower one.
                                        if (qcHi > 0f)
                                        {
                                            qcHi = (float)modMiscellaneous.RoundedLog2(Convert.ToDecimal(qcHi));
                                            chartAreaAxisX.StripLines.Add(new StripLine()
                                            {
                                                Interval = 0,
                                                BackColor = Color.Red,
                                                IntervalOffset = qcHi - dilutionAdjust,
                                                StripWidth = BreakpointVerticalBarStripWidth
                                            });
                                            bAddedQC = true;
                                        }

                                        if (Globals.s_analysisOptions.HistogramShowLegend && bAddedQC)
                                        {
                                            graphReference.Legends[DefaultLegend].CustomItems.Add(new LegendItem(string.Join(TorroTec.TextConstants.HyphenSpacer, new string[] { Resources.QualityControl, Globals.s_analysisOptions.HistogramQCStrain }), Color.Red, string.Empty));
                                            graphReference.Legends[DefaultLegend].Enabled = true;
                                        }
                                    }
                                    else
                                    {
                                        var bAdded = false;
                                        if (breakpointS > 0f)
                                        {
                                            // The S breakpoint line follows the same rule as the
                                            // lower QC line. It appears only when there is no R
                                            // value, or when R lies more than one doubling above
                                            // S.
                                            if (breakpointR == 0f ||
                                                modMiscellaneous.RoundedLog2(Convert.ToDecimal(breakpointR)) - modMiscellaneous.RoundedLog2(Convert.ToDecimal(breakpointS)) > decimal.One)
                                            {
                                                // create SUS_DIL_CONC breakpoint bar
                                                breakpointS = (float)modMiscellaneous.RoundedLog2(Convert.ToDecimal(breakpointS));
                                                chartAreaAxisX.StripLines.Add(
                                                    new StripLine()
                                                    {
                                                        Interval = 0,
                                                        BackColor = Color.Red,
                                                        IntervalOffset = breakpointS + dilutionAdjust,
                                                        StripWidth = BreakpointVerticalBarStripWidth
                                                    });

                                                bAdded = true;
                                            }
                                        }

                                        // create RES_DIL_CONC breakpoint bar
                                        if (breakpointR > 0f)
                                        {
                                            // The R breakpoint line is drawn whenever R exists,
                                            // dilutionAdjust to the left of the R exponent.
                                            breakpointR = (float)modMiscellaneous.RoundedLog2(Convert.ToDecimal(breakpointR));
                                            chartAreaAxisX.StripLines.Add(new StripLine()
                                            {
                                                Interval = 0,
                                                BackColor = Color.Red,
                                                IntervalOffset = breakpointR - dilutionAdjust,
                                                StripWidth = BreakpointVerticalBarStripWidth
                                            });
                                            bAdded = true;
                                        }

                                        if (Globals.s_analysisOptions.HistogramShowLegend && bAdded)
                                        {
                                            graphReference.Legends[DefaultLegend].CustomItems.Add(new LegendItem(Resources.Breakpoints, Color.Red, string.Empty));

                                            graphReference.Legends[DefaultLegend].Enabled = true;
                                        }
                                    }
                                }

                                break;
                            }

                        case "RIS STATS":
                            {
                                // A second series of ErrorBar type carries the confidence
                                // intervals. Each of its points takes three Y values: the centre,
                                // the lower bound and the upper bound.
                                graphReference.Series.Add("ErrorBarSeries");
                                graphReference.Series["ErrorBarSeries"].LegendText = Resources.NinetyFivePercentConfidenceInterval;
                                graphReference.Series["ErrorBarSeries"].ChartType = SeriesChartType.ErrorBar;
                                graphReference.Series["ErrorBarSeries"].Color = Color.Coral;

                                // One bar is added per drug that has tested isolates. It is
                                // labelled with CodesCombined, or with BlankDataPointLabel when
                                // the codes are empty.
                                var loopTo9 = Information.UBound(_risStats, 1);
                                for (currentDrug = 1; currentDrug <= loopTo9; currentDrug++)
                                {
                                    if (_risStats[currentDrug].NumTested > 0)
                                    {
                                        orgCount++;
                                        tempString = _risStats[currentDrug].CodesCombined;
                                        if (string.IsNullOrEmpty(tempString)) tempString = BlankDataPointLabel;
                                        // Selection picks the measure: 1 resistant, 2
                                        // intermediate, 3 SSDD, 4 susceptible, 5 unknown, 6 number
                                        // tested. Only resistant and susceptible get confidence
                                        // intervals, and only when percentages are shown. Any
                                        // other selection throws, but only once some drug has
                                        // tested isolates. The catch below then reports it.
                                        switch (theGraphSelectionNumber)
                                        {
                                            case 1:
                                                {
                                                    graphReference.Series[DefaultSeries].Points.AddXY(tempString, _risStats[currentDrug].RR);

                                                    if (!Globals.s_analysisOptions.RISCounts)
                                                    {
                                                        graphReference.Series["ErrorBarSeries"].Points.AddXY(tempString, _risStats[currentDrug].RR, _risStats[currentDrug].ResLowerCI, _risStats[currentDrug].ResUpperCI);
                                                    }

                                                    break;
                                                }

                                            case 2:
                                                {
                                                    graphReference.Series[DefaultSeries].Points.AddXY(tempString, _risStats[currentDrug].II);
                                                    break;
                                                }

                                            case 3:
                                                {
                                                    graphReference.Series[DefaultSeries].Points.AddXY(tempString, _risStats[currentDrug].SSDD);
                                                    break;
                                                }

                                            case 4:
                                                {
                                                    graphReference.Series[DefaultSeries].Points.AddXY(tempString, _risStats[currentDrug].SS);

                                                    if (!Globals.s_analysisOptions.RISCounts)
                                                    {
                                                        graphReference.Series["ErrorBarSeries"].Points.AddXY(tempString, _risStats[currentDrug].SS, _risStats[currentDrug].SuscLowerCI, _risStats[currentDrug].SuscUpperCI);
                                                    }

                                                    break;
                                                }

                                            case 5:
                                                {
                                                    graphReference.Series[DefaultSeries].Points.AddXY(tempString, _risStats[currentDrug].Unk);
                                                    break;
                                                }

                                            case 6:
                                                {
                                                    graphReference.Series[DefaultSeries].Points.AddXY(tempString, _risStats[currentDrug].NumTested);
                                                    break;
                                                }

                                            default:
                                                {
                                                    throw new NotImplementedException("Requested chart is not implemented!");
                                                }
                                        }
                                    }
                                }

                                // The legend shows both the data series and the
                                // confidence-interval series when the histogram legend option is
                                // on.
                                graphReference.Legends[DefaultLegend].Enabled = Globals.s_analysisOptions.HistogramShowLegend;
                                break;
                            }

                        case "RIS SUMMARY ROWS":
                            {
                                // tempNumber starts at zero. A drug without tested isolates is
                                // skipped and gets no bar.
                                tempNumber = 0F;
                                var loopTo10 = Information.UBound(_risSummaryStats[theGraphSelectionNumber].DrugTested, 1);
                                for (currentDrug = 1; currentDrug <= loopTo10; currentDrug++)
                                {
                                    if (_risSummaryStats[theGraphSelectionNumber].NumTestedByDrug[currentDrug] > 0)
                                    {
                                        // Bar labels are the first three characters of the drug
                                        // code in row 1's DrugTested. That row supplies the drug
                                        // code labels for every row.
                                        tempString = _risSummaryStats[1].DrugTested[currentDrug].Substring(0, 3);
                                        if (string.IsNullOrEmpty(tempString)) tempString = BlankDataPointLabel;
                                        switch (Globals.Analysis.RisSummaryColumnVariables[graphSubType])
                                        {
                                            case SusceptibilitySummaryTypes.SusceptiblePercent:
                                                tempNumber = _risSummaryStats[theGraphSelectionNumber].Susceptible[currentDrug];
                                                break;

                                            case SusceptibilitySummaryTypes.ResistantPercent:
                                                tempNumber = _risSummaryStats[theGraphSelectionNumber].Resistant[currentDrug];
                                                break;

                                            case SusceptibilitySummaryTypes.NonSusceptiblePercent:
                                                tempNumber = _risSummaryStats[theGraphSelectionNumber].NonSusceptible[currentDrug];
                                                break;

                                            case SusceptibilitySummaryTypes.NonResistantPercent:
                                                tempNumber = _risSummaryStats[theGraphSelectionNumber].NonResistant[currentDrug];
                                                break;

                                            case SusceptibilitySummaryTypes.IntermediatePercent:
                                                tempNumber = _risSummaryStats[theGraphSelectionNumber].Intermediate[currentDrug];
                                                break;

                                            case SusceptibilitySummaryTypes.SusceptibleDDPercent:
                                                tempNumber = _risSummaryStats[theGraphSelectionNumber].SusceptibleDoseDependent[currentDrug];
                                                break;

                                            case SusceptibilitySummaryTypes.WildTypePercent:
                                                tempNumber = _risSummaryStats[theGraphSelectionNumber].WildType[currentDrug];
                                                break;

                                            case SusceptibilitySummaryTypes.NonWildTypePercent:
                                                tempNumber = _risSummaryStats[theGraphSelectionNumber].NonWildType[currentDrug];
                                                break;
                                        }

                                        graphReference.Series[DefaultSeries].Points.AddXY(tempString, tempNumber);
                                    }
                                }

                                break;
                            }

                        case "RIS SUMMARY COLUMNS":
                            {
                                tempNumber = 0F;
                                var loopTo11 = Information.UBound(_risSummaryStats, 1);
                                for (currentDrug = 1; currentDrug <= loopTo11; currentDrug++)
                                {
                                    // The column variant adds one bar per summary row, labelled
                                    // with its organism. Unlike the row variant, it does not skip
                                    // rows with nothing tested.
                                    tempString = _risSummaryStats[currentDrug].Organism;
                                    if (string.IsNullOrEmpty(tempString)) tempString = BlankDataPointLabel;
                                    switch (Globals.Analysis.RisSummaryColumnVariables[graphSubType])
                                    {
                                        case SusceptibilitySummaryTypes.SusceptiblePercent:
                                            tempNumber = _risSummaryStats[currentDrug].Susceptible[theGraphSelectionNumber];
                                            break;

                                        case SusceptibilitySummaryTypes.ResistantPercent:
                                            tempNumber = _risSummaryStats[currentDrug].Resistant[theGraphSelectionNumber];
                                            break;

                                        case SusceptibilitySummaryTypes.NonSusceptiblePercent:
                                            tempNumber = _risSummaryStats[currentDrug].NonSusceptible[theGraphSelectionNumber];
                                            break;

                                        case SusceptibilitySummaryTypes.NonResistantPercent:
                                            tempNumber = _risSummaryStats[currentDrug].NonResistant[theGraphSelectionNumber];
                                            break;

                                        case SusceptibilitySummaryTypes.IntermediatePercent:
                                            tempNumber = _risSummaryStats[currentDrug].Intermediate[theGraphSelectionNumber];
                                            break;

                                        case SusceptibilitySummaryTypes.SusceptibleDDPercent:
                                            tempNumber = _risSummaryStats[currentDrug].SusceptibleDoseDependent[theGraphSelectionNumber];
                                            break;

                                        case SusceptibilitySummaryTypes.WildTypePercent:
                                            tempNumber = _risSummaryStats[currentDrug].WildType[theGraphSelectionNumber];
                                            break;

                                        case SusceptibilitySummaryTypes.NonWildTypePercent:
                                            tempNumber = _risSummaryStats[currentDrug].NonWildType[theGraphSelectionNumber];
                                            break;
                                    }

                                    graphReference.Series[DefaultSeries].Points.AddXY(tempString, tempNumber);
                                }

                                break;
                            }

                        case "ISOLATE SUMMARY ROWS":
                        case "PROFILE SUMMARY ROWS":
                            {
                                // When cluster information is retrieved, each cluster's start and
                                // end dates for this row are turned into bar positions. Bars
                                // inside a cluster can then be coloured differently.
                                if (_retrieveClusterInfo)
                                {
                                    // The arrays are sized to the upper bound + 1 so they can be
                                    // indexed from 1. Slot 0, and any cluster that is skipped,
                                    // stays at 0 for both ends.
                                    iArray = new int[Information.UBound(_clusterDates[theGraphSelectionNumber].StartDate, 1) + 1];
                                    jArray = new int[Information.UBound(_clusterDates[theGraphSelectionNumber].StartDate, 1) + 1];

                                    var loopTo12 = Information.UBound(_clusterDates[theGraphSelectionNumber].StartDate, 1);
                                    for (currentDrug = 1; currentDrug <= loopTo12; currentDrug++)
                                    {
                                        // A cluster with an unset start or end is skipped. Its 0
                                        // to 0 range never matches, because pointCount starts at
                                        // 1.
                                        if (_clusterDates[theGraphSelectionNumber].StartDate[currentDrug] != DateTime.MinValue &&
                                            _clusterDates[theGraphSelectionNumber].EndDate[currentDrug] != DateTime.MinValue)
                                        {
                                            DateTime startDate = _clusterDates[theGraphSelectionNumber].StartDate[currentDrug];
                                            DateTime endDate = _clusterDates[theGraphSelectionNumber].EndDate[currentDrug];

                                            // DateDiff counts whole intervals of the summary
                                            // column unit from _lowestDate, with weeks starting on
                                            // Sunday and week 1 containing January 1. The count is
                                            // then shifted by the date window. For example, a
                                            // DateDiff of 2 with startColumn 2 gives 2 + 1 - 2 + 1
                                            // = 2.
                                            iArray[currentDrug] = Conversions.ToInteger(((DateAndTime.DateDiff(_m1AnalysisSummaryColumnTimeInterval, _lowestDate, startDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L) - startColumn) + 1L);
                                            jArray[currentDrug] = Conversions.ToInteger(((DateAndTime.DateDiff(_m1AnalysisSummaryColumnTimeInterval, _lowestDate, endDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L) - startColumn) + 1L);

                                            // Positions are clamped to the range from 0 to
                                            // _numSummaryColumns, so a cluster running past either
                                            // end of the data still marks the bars inside it.
                                            if (iArray[currentDrug] < 0)
                                            {
                                                iArray[currentDrug] = 0;
                                            }

                                            if (iArray[currentDrug] > _numSummaryColumns)
                                            {
                                                iArray[currentDrug] = Conversions.ToInteger(_numSummaryColumns);
                                            }

                                            if (jArray[currentDrug] < 0)
                                            {
                                                jArray[currentDrug] = 0;
                                            }

                                            if (jArray[currentDrug] > _numSummaryColumns)
                                            {
                                                jArray[currentDrug] = Conversions.ToInteger(_numSummaryColumns);
                                            }
                                        }
                                    }
                                }

                                // pointCount numbers the bars as they are added, starting at 1. It
                                // is the same scale the cluster bounds were converted to.
                                pointCount = 0;
                                var loopTo13 = Information.UBound(_lineListSummary[theGraphSelectionNumber].ColumnData, 1);
                                for (currentDrug = 0; currentDrug <= loopTo13; currentDrug++)
                                {
                                    var addValue = false;

                                    if (_summaryColumnFieldType == FieldTypes.Date_)
                                    {
                                        // Value is column index, not the value itself.
                                        addValue = currentDrug >= startColumn && currentDrug <= endColumn;
                                    }
                                    else
                                    {
                                        // For non-date columns, only periods or categories with a
                                        // positive value get a bar.
                                        addValue = _lineListSummary[theGraphSelectionNumber].ColumnData[currentDrug] > 0;
                                    }

                                    if (addValue)
                                    {
                                        pointCount++;
                                        var inCluster = false;

                                        // Color data points that are considered potential intervention-reportable events
                                        if (_retrieveClusterInfo)
                                        {
                                            var loopEnd = Information.UBound(iArray, 1);
                                            for (var clusterIndex = 1; clusterIndex <= loopEnd; clusterIndex++)
                                            {
                                                // Cluster bounds are inclusive at both ends. A bar
                                                // belongs to the first cluster whose range contains
                                                // its position.
                                                if (pointCount >= iArray[clusterIndex] && pointCount <= jArray[clusterIndex])
                                                {
                                                    inCluster = true;
                                                    break;
                                                }
                                            }
                                        }

                                        // Column labels come from row 1's ColumnCode, since every
                                        // summary row shares the same columns.
                                        tempString = _lineListSummary[1].ColumnCode[currentDrug];
                                        if (string.IsNullOrEmpty(tempString)) tempString = BlankDataPointLabel;

                                        graphReference.Series[DefaultSeries].Points.AddXY(tempString, _lineListSummary[theGraphSelectionNumber].ColumnData[currentDrug]);

                                        if (inCluster)
                                        {
                                            // Points.Last() is the point just added. Cluster bars
                                            // are dark red, and every other bar is set back to
                                            // navy explicitly.
                                            graphReference.Series[0].Points.Last().Color = System.Drawing.Color.DarkRed;
                                        }
                                        else
                                        {
                                            graphReference.Series[0].Points.Last().Color = System.Drawing.Color.Navy;
                                        }
                                    }
                                }

                                // When no bar was added, a single unlabelled zero point is added
                                // so the series still has something to draw.
                                if (pointCount == 0)
                                {
                                    graphReference.Series[DefaultSeries].Points.AddXY(string.Empty, 0);
                                }

                                // The group boxes follow _showGraph only in this branch. Other
                                // graph types leave their visibility as it was.
                                RowVariableGroupBox.Visible = _showGraph;
                                ColumnVariableGroupBox.Visible = _showGraph;

                                break;
                            }

                        case "ISOLATE SUMMARY COLUMNS":
                        case "PROFILE SUMMARY COLUMNS":
                            {
                                // Age groups are shown in their natural order.
                                if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 > 0 &&
                                    (String_Ext.NullSafeUpperInvariant(Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable1].dbName) ?? "") == (CommonFields.Origin.Age ?? ""))
                                {
                                    // The ref parameter is copied into a local so that the LINQ
                                    // lambdas can capture it.
                                    int tempGraphSelection = theGraphSelectionNumber;
                                    var ageRows = _lineListSummary.Skip(1)
                                                                  .Where(s => s.ColumnData[tempGraphSelection] > 0)
                                                                  .OrderBy(s => AgeGroups.SortOrder(s.RowCodesCombined.ToString()));

                                    foreach (var ageRow in ageRows)
                                    {
                                        tempString = ageRow.RowCodesCombined.ToString();
                                        if (string.IsNullOrEmpty(tempString)) tempString = BlankDataPointLabel;
                                        graphReference.Series[DefaultSeries].Points.AddXY(tempString, ageRow.ColumnData[tempGraphSelection]);
                                    }

                                    // break leaves the switch case here, so the stored-order loop
                                    // below does not add the age bars a second time.
                                    break;
                                }

                                // Otherwise rows are added in stored order, from 1 upward, and
                                // only those with a positive value in the selected column.
                                var loopTo14 = Information.UBound(_lineListSummary, 1);
                                for (currentDrug = 1; currentDrug <= loopTo14; currentDrug++)
                                {
                                    if (_lineListSummary[currentDrug].ColumnData[theGraphSelectionNumber] > 0)
                                    {
                                        tempString = _lineListSummary[currentDrug].RowCodesCombined.ToString();
                                        if (string.IsNullOrEmpty(tempString)) tempString = BlankDataPointLabel;
                                        graphReference.Series[DefaultSeries].Points.AddXY(tempString, _lineListSummary[currentDrug].ColumnData[theGraphSelectionNumber]);
                                    }
                                }

                                break;
                            }
                    }
                }
            }

            catch (Exception ex)
            {
                // The error handler receives a retry flag set to false and the batch-mode setting.
                // The method then returns normally, with whatever the chart holds at that point.
                bool blnRetry = false;
                modMiscellaneous.SystemErrorHandler(ex, "GraphHistogram", "AnalysisOutput", false, ref blnRetry, Globals.s_batchMode);
            }
        }

        #endregion
    }
}
