/*
 * Holds reusable SQLite insert commands for the isolate listing and its summary, together with
 * their parameter name list and parameter map, and releases them.
 */
using System.Collections.Generic;
using System.Data.SQLite;
using Microsoft.VisualBasic;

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
            /// Disposes both commands and clears all four fields, so any later user must handle
            /// null and rebuild them. A repeated call does nothing more.
            /// </summary>
            public static void Dispose()
            {
                s_lineListingInsertCmd?.Dispose();
                s_lineListingInsertCmd = null;
                s_lineListingParameterNames = null;
                s_lineListingSummaryInsertCmd?.Dispose();
                s_lineListingSummaryInsertCmd = null;
                s_lineListingSummaryParameters = null;
            }
        }
    }
}
