/*
 * The BacTrack RIS dictionary read back for one organism: the percentage susceptible and the
 * number tested of each analysis antibiotic (columns "S" and "N" with the drug's complete code)
 * and the organism's number of isolates, as the low-frequency alerts compare an isolate with them.
 */
using System;
using System.Data.SQLite;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class BacTrackRoutines
        {
            /// <summary>
            /// Fills the three shared lookups from the first RISDICT row whose organism matches
            /// theOrganismCode. Slot i of the percent-susceptible and number-tested arrays belongs
            /// to theCurrentDrugs[i].
            /// </summary>
            internal static void DictRisLookup(string theOrganismCode, CurrentDrug[] theCurrentDrugs)
            {
                // Only drugs that fit both arrays are read. For example, 30 current drugs and 25
                // lookup slots read drugs 1 to 25.
                int lastDrug = Math.Min(Information.UBound(theCurrentDrugs, 1), Information.UBound(Globals.s_bacTrackPerctSusceptibleLookup, 1));
                // Clearing first means that a missing row or column leaves zeros rather than the
                // previous organism's values.
                Array.Clear(Globals.s_bacTrackPerctSusceptibleLookup, 0, Globals.s_bacTrackPerctSusceptibleLookup.Length);
                Array.Clear(Globals.s_numTestedByDrugLookup, 0, Globals.s_numTestedByDrugLookup.Length);
                Globals.s_numIsolatesByOrganismRISLookup = 0;

                string dictionaryName = "RISDICT";
                int first = 1;
                // Both iteration numbers passed to the name adjustment are 1, through the same
                // variable.
                string tableName = AdjustOutputRecordsetName(ref dictionaryName, ref first, ref first);
                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.ApplicationPath + BacTrackFileName, false)))
                {
                    connection.Open();
                    // The organism code matches regardless of case.
                    using (var command = new SQLiteCommand($"SELECT * FROM [{tableName}] WHERE [{CommonFields.Microbiology.Organism}] = @organism COLLATE NOCASE", connection))
                    {
                        command.Parameters.AddWithValue("@organism", theOrganismCode);
                        using (SQLiteDataReader reader = command.ExecuteReader())
                        {
                            // With no matching row, every lookup stays zero.
                            if (!reader.Read()) return;
                            // Column names are collected so that a drug without an S or N column
                            // is skipped instead of failing the read.
                            var columns = Enumerable.Range(0, reader.FieldCount).Select(reader.GetName).ToList();
                            // A null count gives 0.
                            if (columns.Contains(CommonFields.RIS.NumberTested)) Globals.s_numIsolatesByOrganismRISLookup = Convert.ToInt32(reader[CommonFields.RIS.NumberTested].NullSafeLong(0));
                            for (int i = 1; i <= lastDrug; i++)
                            {
                                // A drug's columns are named "S" or "N" followed by its complete
                                // code.
                                string drugCode = Globals.s_labDrugs[theCurrentDrugs[i].DrugNumber].DrugCodeComplete;
                                if (columns.Contains("S" + drugCode)) Globals.s_bacTrackPerctSusceptibleLookup[i] = (float)reader["S" + drugCode].NullSafeDouble();
                                if (columns.Contains("N" + drugCode)) Globals.s_numTestedByDrugLookup[i] = Convert.ToInt32(reader["N" + drugCode].NullSafeLong(0));
                            }
                        }
                    }
                }
            }
        }
    }
}
