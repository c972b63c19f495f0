/*
 * The nosocomial listing: from the analysis records, sorted by organism (or organism group),
 * patient, laboratory and specimen date, the isolates of hospital origin (GLASS rule: specimen
 * taken on the third day in hospital or later, or an origin given as HO) are listed, once per
 * patient and organism within the episode interval (days since that patient's previous listed
 * isolate of the organism).
 */
using System;
using System.Data.SQLite;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal static partial class NosocomialListing
        {
            /// <summary>
            /// Each hospital-origin isolate is copied into OutputRecordsetName. One is skipped when
            /// it repeats the previously listed organism, laboratory and patient within
            /// theEpisodeIntervalDays of that earlier listing.
            /// </summary>
            internal static void FilterRecordset(SQLiteConnection connection, string theSourceTableName, SQLiteDataReader inputReader, bool groupedOrganisms, uint theEpisodeIntervalDays)
            {
                DataField[] fields = RemoveRowIndexField(m_MainTempFileFields);
                var columns = Enumerable.Range(0, inputReader.FieldCount).Select(inputReader.GetName).ToList();
                // Only fields that also exist as reader columns, matched without regard to case,
                // are copied, in the order of the field list.
                var listed = fields.Where(field => columns.Contains(field.dbName, StringComparer.OrdinalIgnoreCase)).ToArray();
                // Placeholders @p0, @p1 and so on follow the order of listed, so parameter i
                // always feeds column i.
                string insertSql = $"INSERT INTO [{OutputRecordsetName}] ({string.Join(", ", listed.Select(field => "[" + field.dbName + "]"))}) VALUES ({string.Join(", ", listed.Select((field, i) => "@p" + i))})";
                // With previousKey starting as null, the first hospital-origin record is always
                // listed.
                string previousKey = null;
                DateTime previousListedDate = DateTime.MinValue;
                using (var transaction = connection.BeginTransaction())
                using (var insert = new SQLiteCommand(insertSql, connection, transaction))
                {
                    // The parameters are created once and reused for every row; only their values
                    // change.
                    for (int i = 0; i < listed.Length; i++) insert.Parameters.AddWithValue("@p" + i, DBNull.Value);
                    while (inputReader.Read())
                    {
                        // A cancelled analysis stops reading, but the rows inserted so far are
                        // still committed below.
                        if (Globals.CancelAnalysis) break;
                        string organism = groupedOrganisms && columns.Contains("DynamicGroupCode") ? inputReader["DynamicGroupCode"].NullSafeString() : ReadText(inputReader, columns, CommonFields.Microbiology.Organism);
                        DateTime specimenDate = DatabaseHelper.NullSafeDate(columns.Contains(CommonFields.Specimen.SpecimenDate) ? inputReader[CommonFields.Specimen.SpecimenDate] : null);
                        DateTime admissionDate = DatabaseHelper.NullSafeDate(columns.Contains(CommonFields.Location.DateOfAdmission) ? inputReader[CommonFields.Location.DateOfAdmission] : null);
                        string origin = CalculateGLASSInfectionOrigin(admissionDate, specimenDate, ReadText(inputReader, columns, CommonFields.Location.WardType), ReadText(inputReader, columns, CommonFields.Location.InfectionOrigin));
                        // Skipped records never touch previousKey or previousListedDate.
                        if (origin != TorroTec.GLASS.Library.StratifierCodes.Origin.Hospital) continue;

                        string key = string.Join("\t", organism, ReadText(inputReader, columns, CommonFields.Hidden.Laboratory), ReadText(inputReader, columns, CommonFields.Origin.PatientID)).ToLowerInvariant();
                        // With an interval of 14, a listing on day 1 suppresses the same key on
                        // day 10 (9 < 14) but not on day 16 (15), which becomes the new reference.
                        // Suppressed records don't extend the episode. Only the last listed key is
                        // compared, so identical keys must arrive together.
                        if (key == previousKey && (specimenDate - previousListedDate).TotalDays < theEpisodeIntervalDays) continue;
                        previousKey = key;
                        previousListedDate = specimenDate;

                        for (int i = 0; i < listed.Length; i++) insert.Parameters[i].Value = inputReader[listed[i].dbName] ?? DBNull.Value;
                        insert.ExecuteNonQuery();
                        s_iterationCountOrgSelection += 1L;
                    }
                    transaction.Commit();
                }
            }

            private static string ReadText(SQLiteDataReader inputReader, System.Collections.Generic.List<string> columns, string fieldName)
            {
                // A missing column reads as an empty string, and any value found is trimmed.
                return columns.Contains(fieldName, StringComparer.OrdinalIgnoreCase) ? inputReader[fieldName].NullSafeString().Trim() : string.Empty;
            }
        }
    }
}
