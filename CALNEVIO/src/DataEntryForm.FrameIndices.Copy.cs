/*
 * Adds to DataEntryForm a private enumeration naming ten frames.
 */
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
    partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// Values follow declaration order, so Origin is 0 and Other is 9.
        /// </summary>
        enum FrameIndices { Origin, Disease, Treatment, RiskFactors, Location, Farm, Specimen, Microscopy, Microbiology, Other };
    }
}
