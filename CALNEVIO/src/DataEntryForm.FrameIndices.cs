/*
 * Names the data-entry form's ten sections in a fixed order.
 */
using System.Windows.Forms;
using TorroTec;
using VB = Microsoft.VisualBasic;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// Values count from zero in declaration order, so Origin is 0 and Other is 9.
        /// </summary>
        private enum FrameIndices
        {
            Origin, Disease, Treatment, RiskFactors, Location, Farm, Specimen, Microscopy, Microbiology, Other
        }
    }
}
