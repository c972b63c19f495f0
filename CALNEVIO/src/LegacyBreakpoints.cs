/*
 * Turns the AMR_Engine breakpoint list into DataRows and files them in a two-level lookup. The
 * outer key joins the guideline with a two-digit year, and the inner key is the CALNEVIO test.
 * Rows are built from the schema of a temporary table, but they are kept only in the lookup and
 * never added to that table.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;

using AMR_Engine;
using TorroTec;

namespace CALNEVIO
{
    public class LegacyBreakpoints
    {
        /// <summary>
        /// The dictionary passed in is changed in place. Rows are added to any existing entries,
        /// and new keys are created as needed. The method returns true when the lookup holds any
        /// entry afterward, which includes entries that were there before the call.
        /// </summary>
        public static bool TransformBreakpoints(ref Dictionary<string, Dictionary<string, List<DataRow>>> breakpointLookup)
        {
            // The table only supplies the column layout for NewRow, and it is disposed when the
            // loop ends.
            using (DataTable bpTable = CodeLookup.BreakpointColumns.NewTable())
            {
                // ECOFF breakpoints are skipped, so only the other breakpoint types go into the
                // lookup.
                foreach (Breakpoint thisBP in Breakpoint.Breakpoints.Where(thisBP => thisBP.BREAKPOINT_TYPE != "ECOFF"))
                {
                    var row = bpTable.NewRow();
                    var lookupGuidelines = thisBP.GUIDELINES;
                    // Only the last two digits of the year are added. For example, GUIDELINES
                    // "CLSI" with YEAR 2019 gives the key "CLSI19".
                    lookupGuidelines += (thisBP.YEAR % 100).ToInvariant();
                    row[CodeLookup.BreakpointColumns.Guidelines] = lookupGuidelines;
                    row[CodeLookup.BreakpointColumns.TestMethod] = thisBP.TEST_METHOD;
                    row[CodeLookup.BreakpointColumns.Potency] = thisBP.POTENCY;
                    row[CodeLookup.BreakpointColumns.OrganismCode] = thisBP.ORGANISM_CODE;
                    row[CodeLookup.BreakpointColumns.BreakpointType] = thisBP.BREAKPOINT_TYPE;
                    row[CodeLookup.BreakpointColumns.Host] = thisBP.HOST;
                    row[CodeLookup.BreakpointColumns.SiteOfInfection] = thisBP.SITE_OF_INFECTION;
                    row[CodeLookup.BreakpointColumns.ReferenceTable] = thisBP.REFERENCE_TABLE;
                    row[CodeLookup.BreakpointColumns.CALNEVIO_Code] = thisBP.CALNEVIO_ABX_CODE;
                    row[CodeLookup.BreakpointColumns.CALNEVIO_Test] = thisBP.CALNEVIO_TEST;
                    // Only "DISK" puts its S and R values in the disk columns. Every other test
                    // method puts them in the MIC columns.
                    if (thisBP.TEST_METHOD == "DISK")
                    {
                        row[CodeLookup.BreakpointColumns.Disk_Resistant] = thisBP.R;
                        row[CodeLookup.BreakpointColumns.Disk_Susceptible] = thisBP.S;
                    }
                    else
                    {
                        row[CodeLookup.BreakpointColumns.MIC_Susceptible] = thisBP.S;
                        row[CodeLookup.BreakpointColumns.MIC_Resistant] = thisBP.R;
                    }
                    row[CodeLookup.BreakpointColumns.IntermediateRange] = thisBP.I;
                    row[CodeLookup.BreakpointColumns.SDD_Range] = thisBP.SDD;

                    // There are three cases. If both keys exist, the row is added to that list. If
                    // only the guideline key exists, a new test list is added. If neither exists,
                    // a new inner dictionary is created holding a single list.
                    if (breakpointLookup.ContainsKey(lookupGuidelines))
                    {
                        if (breakpointLookup[lookupGuidelines].ContainsKey(thisBP.CALNEVIO_TEST))
                        {
                            breakpointLookup[lookupGuidelines][thisBP.CALNEVIO_TEST].Add(row);
                        }
                        else
                        {
                            var newList = new List<DataRow>(1) { row };
                            breakpointLookup[lookupGuidelines].Add(thisBP.CALNEVIO_TEST, newList);
                        }
                    }
                    else
                    {
                        var list = new List<DataRow>(1) { row };
                        var bps = new Dictionary<string, List<DataRow>>()
                        {
                            { thisBP.CALNEVIO_TEST, list }
                        };

                        breakpointLookup.Add(lookupGuidelines, bps);
                    }
                }
            }

            // An empty incoming lookup with only ECOFF breakpoints available returns false.
            return breakpointLookup.Count > 0;
        }
    }
}
