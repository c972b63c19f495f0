using System.Collections.Generic;
using System.Data;

/*
 * The sample statistics of the GLASS validation form: the number of patients sampled
 * (NUMSAMPLEDPATIENTS of the GLASS sample file) per specimen and stratifier.
 */
namespace CALNEVIO.GLASS.Validation
{
    internal static class Samples
    {
        internal const string PatientsColumn = "NUMSAMPLEDPATIENTS";

        public static DataTable Overall(string databaseFile) => Summarize(CommonRoutines.ReadStatistics(databaseFile, false), null);

        public static DataTable BySex(string databaseFile) => Summarize(CommonRoutines.ReadStatistics(databaseFile, false), CommonRoutines.GenderColumn);

        public static DataTable ByAgeGroup(string databaseFile) => Summarize(CommonRoutines.ReadStatistics(databaseFile, false), CommonRoutines.AgeGroupColumn);

        public static DataTable ByOrigin(string databaseFile) => Summarize(CommonRoutines.ReadStatistics(databaseFile, false), CommonRoutines.OriginColumn);

        /// <summary>
        /// The GLASS sample file as written.
        /// </summary>
        public static DataTable RawData(string samplesFile) => CommonRoutines.ReadFile(samplesFile);

        /// <summary>
        /// Sample rows (of the database or of a GLASS sample file) summed by specimen and the
        /// stratifier column, if any.
        /// </summary>
        internal static DataTable Summarize(DataTable rows, string stratifierColumn)
        {
            var groupColumns = new List<string> { CommonRoutines.SpecimenColumn };
            var table = new DataTable();
            table.Columns.Add("Specimen");
            if (stratifierColumn != null)
            {
                groupColumns.Add(stratifierColumn);
                table.Columns.Add(CommonRoutines.StratifierHeading(stratifierColumn));
            }
            table.Columns.Add("Number of patients", typeof(int));

            foreach (var group in CommonRoutines.Sum(rows, groupColumns.ToArray(), new[] { PatientsColumn }))
            {
                var values = new List<object>(group.Key) { group.Value[0] };
                table.Rows.Add(values.ToArray());
            }
            return table;
        }
    }
}
