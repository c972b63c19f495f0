/*
 * Adds to the partial DataEntryForm class a private nested enum of named indices, Origin through
 * Other.
 */
using System.Windows.Forms;
using System.Drawing.Imaging;
using TorroTec;
using Microsoft.VisualBasic;
using System.Data.SQLite;

namespace CALNEVIO
{
    partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// Members take implicit values 0 to 9 in declared order, so inserting or reordering
        /// members shifts every later index.
        /// </summary>
        enum FrameIndices { Origin, Disease, Treatment, RiskFactors, Location, Farm, Specimen, Microscopy, Microbiology, Other };
    }
}
