/*
 * Draws the scatterplot of two selected antibiotics on GraphicalOutput, using the axis drugs and
 * options read from Globals. It wipes and resizes the chart and adds a single point series. Point
 * positions go into the series and their texts into labels, in the same order, so the final loop
 * can pair them by index.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;

namespace CALNEVIO
{
    internal partial class AnalysisOutput : FormTemplate
    {
        /// <summary>
        /// Graphs the results of two antibiotics against each other (GraphXY of the old
        /// frmOutputBox). Each point carries the count, or the percentage of _graphTot, of the
        /// isolates in _scatterplotPointCounts at that pair of values; quantitative results sit
        /// at bar + 5 on both axes, qualitative ones on a 3 x 3 grid of interpretations.
        /// </summary>
        private void CreateScatterplot()
        {
            // The axis numbers index the lab drug table. Each drug's test method, cast to int,
            // then indexes the short method names and s_mic.
            var xDrug = Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum];
            var yDrug = Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum];
            int xTestMethod = (int)xDrug.TestMethod;
            int yTestMethod = (int)yDrug.TestMethod;

            dataGrid.Visible = false;
            _showTable = false;
            GraphSelectionTestMeasurements.Visible = false;
            GraphSelectionRIS.Visible = false;

            // Clearing first leaves the series and area added below as the only ones. The size is
            // 80% of the primary screen's height and 60% of its width, e.g. 864 by 1152 pixels on
            // a 1920 x 1080 screen.
            var chart = GraphicalOutput;
            chart.Titles.Clear();
            chart.Series.Clear();
            chart.ChartAreas.Clear();
            if (chart.Height != (int)(Screen.PrimaryScreen.Bounds.Height * 0.8))
                chart.Height = (int)(Screen.PrimaryScreen.Bounds.Height * 0.8);
            if (chart.Width != (int)(Screen.PrimaryScreen.Bounds.Width * 0.6))
                chart.Width = (int)(Screen.PrimaryScreen.Bounds.Width * 0.6);
            chart.Left = CopyTableButton.Left + 11;
            chart.Top = cmdContinue.Bottom + 25;
            chart.Visible = _showGraph;
            chart.BringToFront();
            if (chart.Legends.Count > 0)
                chart.Legends[0].Enabled = false;

            var series = chart.Series.Add("anlSeries");
            var chartArea = chart.ChartAreas.Add("anlChrtArea");
            series.ChartType = SeriesChartType.Point;
            series.Color = Color.Navy;
            chartArea.AxisX.MajorGrid.Enabled = false;
            chartArea.AxisY.MajorGrid.Enabled = false;
            chartArea.AxisY.Title = yDrug.DrugCodeDisplay + " (" + Globals.s_testMethodTextShort[yTestMethod] + ")";
            chartArea.AxisX.Title = xDrug.DrugCodeDisplay + " (" + Globals.s_testMethodTextShort[xTestMethod] + ")";

            var labels = new List<string>();
            if (!Globals.Analysis.ScatterPlotQualitative)
            {
                // The bar counts for each drug's test method set the bounds, so
                // _scatterplotPointCounts is read at [1..totalColumns, 1..totalRows].
                int totalColumns = Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[xTestMethod]];
                int totalRows = Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[yTestMethod]];

                // ticks every 2 dilutions
                chartArea.AxisX.Interval = 2;

                for (int x = 1; x <= totalColumns; x++)
                {
                    for (int y = 1; y <= totalRows; y++)
                    {
                        double xValue = x + 5;
                        double yValue = _scatterplotPointCounts[x, y] != 0 ? y + 5 : 0;
                        string label = string.Empty;
                        if (!Globals.s_analysisOptions.ScatterPlotCounts)
                        {
                            // Percentages round to whole numbers, e.g. 3 of 400 is 0.75% and gives
                            // "1". Math.Round sends halves to even, so 2 of 400 (0.5%) gives "0"
                            // and later becomes a dot. With _graphTot at 0 the label stays empty.
                            if (_graphTot != 0)
                                label = ((short)Math.Round((double)_scatterplotPointCounts[x, y] / _graphTot * 100)).ToString();
                        }
                        else
                        {
                            label = _scatterplotPointCounts[x, y].ToString();
                        }

                        // A count too small to show as a whole percentage is marked with a dot.
                        if (label == "0")
                            label = _scatterplotPointCounts[x, y] == 0 ? string.Empty : ".";

                        // Only labelled cells get a point, so empty cells are left out and labels
                        // keeps exactly one entry per point.
                        if (label != string.Empty)
                        {
                            labels.Add(label);
                            series.Points.AddXY(xValue, yValue);
                        }
                    }
                }

                // Recalculating makes the axis maximum readable here. maxX counts that maximum in
                // steps of 2, e.g. a maximum of 20 gives 10 labels.
                chartArea.RecalculateAxesScale();
                int maxX = (int)(chartArea.AxisX.Maximum / chartArea.AxisX.Interval);
                for (int x = 1; x <= maxX; x++)
                {
                    double axisLabel = 0;
                    if (xDrug.TestMethod == Drug.TestCodes.Disk)
                    {
                        // For disk results, with maxX 10, x = 1..8 gives labels at 6, 8, ..., 20,
                        // which line up with columns plotted at x + 5. x = 9 gives 9 and x = 10
                        // gives 10.
                        if (x <= maxX - 2)
                            axisLabel = x * 2 + 4;
                        else if (x == maxX - 1)
                            axisLabel = maxX - 1;
                        else
                            axisLabel = maxX;
                    }
                    else
                    {
                        if (x == 1)
                            chartArea.AxisX.Name = "<";
                        else if (x <= maxX - 2)
                            chartArea.AxisX.Name = Globals.s_micUsualValues[x * 2 - 1].Trim();
                        else if (x == maxX - 1)
                            chartArea.AxisX.Name = ">";
                        else
                            chartArea.AxisX.Name = string.Empty;
                    }

                    // Each label spans one unit from its position, and the label at maxX gets no
                    // text.
                    chartArea.AxisX.CustomLabels.Add(axisLabel, axisLabel + 1, axisLabel == maxX ? string.Empty : axisLabel.ToString());
                }

                chartArea.AxisX.MajorTickMark.Enabled = false;
                chartArea.AxisY.MajorTickMark.Enabled = false;
            }
            else
            {
                // Qualitative axes are fixed at 0 to 30 with grid lines every 10 rather than
                // scaled from the data.
                chartArea.AxisX.MajorGrid.Enabled = true;
                chartArea.AxisY.MajorGrid.Enabled = true;
                chartArea.AxisX.Interval = 10;
                chartArea.AxisY.Interval = 10;
                chartArea.AxisY.Minimum = 0;
                chartArea.AxisY.Maximum = 30;
                chartArea.AxisX.Maximum = 30;

                var xValues = new List<int>();
                var yValues = new List<int>();
                // All nine interpretation pairs get a point, even empty ones, so labels matches
                // the points bound at the end.
                for (int x = 1; x <= 3; x++)
                {
                    for (int y = 1; y <= 3; y++)
                    {
                        xValues.Add(x);
                        yValues.Add(y);
                        string label;
                        if (!Globals.s_analysisOptions.ScatterPlotCounts)
                        {
                            // One decimal is kept, e.g. 1 of 3 isolates gives "33.3%". An empty
                            // cell's "0%" is blanked, while a nonzero share that rounds down still
                            // shows "0%".
                            label = (Math.Round((double)_scatterplotPointCounts[x, y] / _graphTot * 100 * 10) / 10) + "%";
                            if (label == "0%" && _scatterplotPointCounts[x, y] == 0)
                                label = string.Empty;
                        }
                        else
                        {
                            label = _scatterplotPointCounts[x, y].ToString();
                            if (label == "0")
                                label = string.Empty;
                        }

                        labels.Add(label);
                    }
                }

                series.Points.DataBindXY(xValues, yValues);
            }

            // Painting each marker in the background colour leaves only its centered label
            // visible.
            for (int i = 0; i < series.Points.Count; i++)
            {
                series.Points[i].Label = labels[i];
                series.Points[i]["LabelStyle"] = "Center";
                series.Points[i].Color = chart.BackColor;
            }
        }
    }
}
