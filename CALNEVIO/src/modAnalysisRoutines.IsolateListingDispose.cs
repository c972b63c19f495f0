/*
 * Keeps the SQLite insert commands and parameter lookups used to write line-listing rows and their
 * summary rows, and releases them all in Dispose.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SQLite;
using Microsoft.VisualBasic;

// Routines used by IsolateListing
namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class IsolateListingRoutines
        {
            private static SQLiteCommand s_lineListingInsertCmd;
            private static List<string> s_lineListingParameterNames;
            private static SQLiteCommand s_lineListingSummaryInsertCmd;
            private static Dictionary<string, int> s_lineListingSummaryParameters;
            /// <summary>
            /// Disposes both commands and clears all four fields, so they must be built again
            /// before further inserts. A command that was never created is skipped by the
            /// null-conditional call.
            /// </summary>
            public static void Dispose()
            {
                ((Component)s_lineListingInsertCmd)?.Dispose();
                s_lineListingInsertCmd = null;
                s_lineListingParameterNames = null;

                ((Component)s_lineListingSummaryInsertCmd)?.Dispose();
                s_lineListingSummaryInsertCmd = null;
                s_lineListingSummaryParameters = null;
            }
        }
    }
}
