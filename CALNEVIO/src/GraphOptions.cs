/*
 * Carries chart settings: GraphExportInfo holds the fixed description of one chart to export, set
 * once by its constructor, while GraphOptions holds editable colour, axis range, 3D choice and
 * titles for the current analysis type.
 */
using System.Drawing;

namespace CALNEVIO
{
    internal class GraphExportInfo
    {
        /// <summary>
        /// Arguments are stored as given without checks, so zero or negative sizes and null texts
        /// pass through to whatever draws the chart.
        /// </summary>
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

    public class GraphOptions
    {
        public AnalysisStudyTypes CurrentAnalysis { get; set; }

        public Color GraphColor { get; set; }
        public decimal Y_AxisMin { get; set; }
        public decimal Y_AxisMax { get; set; }
        public bool ThreeDimensionalGraph { get; set; }

        /// <summary>
        /// Titles start empty rather than null, so they can be appended to or measured without a
        /// null check.
        /// </summary>
        public string GraphTitle { get; set; } = string.Empty;
        public string X_AxisTitle { get; set; } = string.Empty;
        public string Y_AxisTitle { get; set; } = string.Empty;
    }
}
