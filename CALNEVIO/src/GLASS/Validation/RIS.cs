using System.Collections.Generic;
using System.Data;

/*
 * The RIS statistics of the GLASS validation form: per specimen, pathogen and antibiotic (and
 * stratifier), the numbers of patients resistant, intermediate, susceptible, non-susceptible,
 * without interpretation (UNKNOWN_NO_BRKP) and without AST (UNKNOWN_NO_AST), as in the GLASS RIS
 * file. The number infected is their sum, the number with AST that sum less those without AST;
 * the percentages of the results are of the number with AST, the one without AST of the number
 * infected.
 */
namespace CALNEVIO.GLASS.Validation
{
    internal static class RIS
    {
        internal static readonly string[] CountColumns = { "RESISTANT", "INTERMEDIATE", "SUSCEPTIBLE", "NONSUSCEPTIBLE", "UNKNOWN_NO_BRKP", "UNKNOWN_NO_AST" };

        public static DataTable Overall(string databaseFile) => Summarize(CommonRoutines.ReadStatistics(databaseFile, true), null);

        public static DataTable BySex(string databaseFile) => Summarize(CommonRoutines.ReadStatistics(databaseFile, true), CommonRoutines.GenderColumn);

        public static DataTable ByAgeGroup(string databaseFile) => Summarize(CommonRoutines.ReadStatistics(databaseFile, true), CommonRoutines.AgeGroupColumn);

        public static DataTable ByOrigin(string databaseFile) => Summarize(CommonRoutines.ReadStatistics(databaseFile, true), CommonRoutines.OriginColumn);

        /// <summary>
        /// The GLASS RIS file as written.
        /// </summary>
        public static DataTable RawData(string risFile) => CommonRoutines.ReadFile(risFile);

        /// <summary>
        /// RIS rows (of the database or of a GLASS RIS file) summed by specimen, pathogen,
        /// antibiotic and the stratifier column, if any.
        /// </summary>
        internal static DataTable Summarize(DataTable rows, string stratifierColumn)
        {
            var groupColumns = new List<string> { CommonRoutines.SpecimenColumn, CommonRoutines.PathogenColumn, CommonRoutines.AntibioticColumn };
            var table = new DataTable();
            table.Columns.Add("Specimen");
            table.Columns.Add("Pathogen");
            table.Columns.Add("Antibiotic");
            if (stratifierColumn != null)
            {
                groupColumns.Add(stratifierColumn);
                table.Columns.Add(CommonRoutines.StratifierHeading(stratifierColumn));
            }
            foreach (string heading in new[] { "Number infected", "Number with AST", "Number resistant", "Number intermediate", "Number susceptible", "Number non susceptible", "Number without interpretation", "Number without AST" })
                table.Columns.Add(heading, typeof(int));
            foreach (string heading in new[] { "% Resistant", "% Intermediate", "% Susceptible", "% Non susceptible", "% without interpretation", "% without AST" })
                table.Columns.Add(heading, typeof(decimal));

            foreach (var group in CommonRoutines.Sum(rows, groupColumns.ToArray(), CountColumns))
            {
                decimal[] n = group.Value;
                decimal infected = n[0] + n[1] + n[2] + n[3] + n[4] + n[5];
                decimal withAst = infected - n[5];
                var values = new List<object>(group.Key) { infected, withAst, n[0], n[1], n[2], n[3], n[4], n[5] };
                for (int i = 0; i < 5; i++) values.Add(CommonRoutines.Percent(n[i], withAst));
                values.Add(CommonRoutines.Percent(n[5], infected));
                table.Rows.Add(values.ToArray());
            }
            return table;
        }
    }
}
