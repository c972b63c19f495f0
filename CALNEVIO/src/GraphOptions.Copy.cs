/*
 * Holds graph settings in two containers. GraphExportInfo carries the fixed details needed to
 * export one chart to a file, and GraphOptions carries the chart look that callers may change.
 */
using System.Drawing;
using System.Windows.Forms.DataVisualization.Charting;

namespace CALNEVIO
{
    /// <summary>
    /// All values are set once by the constructor and can only be read afterwards, so a described
    /// export does not change after it is created.
    /// </summary>
    internal class GraphExportInfo
    {
        public GraphExportInfo(string graphType_, string graphVariableValue_, string outputFileName_, string graphDescription_, int chartHeight_, int chartWidth_, float titleFontSize_)
        {
            GraphType = graphType_;
            GraphVariableValue = graphVariableValue_;
            OutputFileName = outputFileName_;
            GraphDescription = graphDescription_;
            ChartHeight = chartHeight_;
            ChartWidth = chartWidth_;
            TitleFontSize = titleFontSize_;
        }

        public string GraphType { get; private set; }
        public string GraphVariableValue { get; private set; }
        public string OutputFileName { get; private set; }
        public string GraphDescription { get; private set; }
        public int ChartHeight { get; private set; }
        public int ChartWidth { get; private set; }
        public float TitleFontSize { get; private set; }
    }


    /// <summary>
    /// Every property can be set from outside. Both titles default to an empty string rather than
    /// null, so callers can use them as text without a null check.
    /// </summary>
    public class GraphOptions
    {
        public AnalysisStudyTypes CurrentAnalysis { get; set; }

        public Color GraphColor { get; set; }

        public string GraphTitle { get; set; } = string.Empty;

        public string X_AxisTitle { get; set; } = string.Empty;
        public string Y_AxisTitle { get; set; } = string.Empty;

        /// <summary>
        /// Both limits default to 0 until they are set. This class does not check that the minimum
        /// is below the maximum.
        /// </summary>
        public decimal Y_AxisMin { get; set; }
        public decimal Y_AxisMax { get; set; }

        public bool ThreeDimensionalGraph { get; set; }
    }
}
