/*
 * Reloads the laboratory drugs' default breakpoints from the antibiotics table, as the antibiotic
 * configuration screen reads them (LoadGlobalBreakpoints there).
 */
using System.Data;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    static partial class modConfigurationRoutines
    {
        /// <summary>
        /// Sets LowBreakpointDefault and HighBreakpointDefault of every drug in Globals.s_labDrugs from the
        /// antibiotics table columns of the drug's guideline (e.g. CLSI25_DR, _DS, _MR, _MS): disk drugs get
        /// R + 1 and S - 1, MIC and Etest drugs S and R; an empty or zero edge gives 0. A drug whose guideline,
        /// code or disk potency the table lacks keeps its values. Returns false when there is no table.
        /// </summary>
        public static bool UpdateBreakpoints()
        {
            if (Globals.s_antibioticsTable == null || Globals.s_breakpointReferences == null || Globals.s_labDrugs == null)
                return false;

            for (int d = 1; d <= Information.UBound(Globals.s_labDrugs, 1); d++)
            {
                ref Drug drug = ref Globals.s_labDrugs[d];
                string guideline = drug.DrugGuideline;
                string column = Globals.s_breakpointReferences.Skip(1).FirstOrDefault(g => g.GuidelinesCode == guideline).GuidelinesVariable;
                bool disk = Globals.s_mic[(int)drug.TestMethod] == 0;
                string code = drug.DrugCode, potency = drug.DiskPotency;
                DataRow row = Globals.s_antibioticsTable.Rows.Cast<DataRow>().FirstOrDefault(r =>
                    DatabaseHelper.NullSafeString(r["CALNEVIO_ABX_CODE"]) == code && (!disk || DatabaseHelper.NullSafeString(r["POTENCY"]) == potency));
                if (string.IsNullOrEmpty(column) || row == null || !row.Table.Columns.Contains(column + "_DR"))
                    continue;

                float edge(string suffix, float shift)
                {
                    string text = DatabaseHelper.NullSafeString(row[column + suffix]);
                    float value = string.IsNullOrWhiteSpace(text) ? 0f : text.ToInvariantSingle();
                    return value == 0f ? 0f : value + shift;
                }

                drug.LowBreakpointDefault = disk ? edge("_DR", 1f) : edge("_MS", 0f);
                drug.HighBreakpointDefault = disk ? edge("_DS", -1f) : edge("_MR", 0f);
            }

            return true;
        }
    }
}
