/*
 * On load, maximizes the form for every study except the two scatterplot types and ties the graph
 * options menu to _showGraph.
 */
using System;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
    internal partial class AnalysisOutput : FormTemplate
    {
        private void LoadHandler(object s, EventArgs e)
        {
            // Scatterplot studies keep whatever window state the form already has.
            if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
            {
                WindowState = FormWindowState.Maximized;
            }
            mnuGraphOptions.Enabled = _showGraph;
        }
    }
}
