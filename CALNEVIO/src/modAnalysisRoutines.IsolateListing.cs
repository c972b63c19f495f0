/*
 * The isolate listing and its summary. SetupIsolateListingAndSummary creates the tables of the
 * study in the session database ("IsolateListing" with the fields of the records, "ListingSummary"
 * with one row per summary row value; DefineFlaggedLineListingTable the listing alone); AddIsolateToListing writes each isolate the analysis keeps,
 * VariableSumInfo each summary row when the row value changes, and CompleteListingSummary turns
 * the counts into percentages of all isolates and patients when the study is closed. The insert
 * commands are made on the analysis connection at their first use.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class IsolateListingRoutines
        {
            private static string s_lineListingTableName = string.Empty;
            private static DataField[] s_lineListingFields = Array.Empty<DataField>();
            private static string s_lineListingSummaryTableName = string.Empty;
            private static DataField[] s_lineListingSummaryFields = Array.Empty<DataField>();

            internal static void SetupIsolateListingAndSummary()
            {
                Dispose();
                s_lineListingTableName = string.Empty;
                s_lineListingSummaryTableName = string.Empty;
                if (Globals.Analysis.Study != AnalysisStudyTypes.IsolateListingSummary)
                {
                    s_lineListingTableName = CreateOutputTable("IsolateListing", out s_lineListingFields);
                }
                if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary || Globals.Analysis.LineListingAndSummary)
                {
                    s_lineListingSummaryTableName = CreateOutputTable("ListingSummary", out s_lineListingSummaryFields);
                }
            }

            /// <summary>The listing of the isolates an alert flags (BacTrack special reports): the isolate listing table alone.</summary>
            internal static void DefineFlaggedLineListingTable()
            {
                Dispose();
                s_lineListingSummaryTableName = string.Empty;
                s_lineListingTableName = CreateOutputTable("IsolateListing", out s_lineListingFields);
            }

            /// <summary>Defines the study's table (named for the file and organism iteration) and creates it empty.</summary>
            private static string CreateOutputTable(string theStudyName, out DataField[] theFields)
            {
                string tableName = AdjustOutputRecordsetName(ref theStudyName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                int coreFieldCount = 0, numberOfAntibiotics = 0;
                string timeInterval = string.Empty;
                DateTime startDate = default, endDate = default;
                string definedName = tableName;
                modReports.DefineOutputDataFields(ref definedName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings,
                    ref numberOfAntibiotics, ref m1_ProfileDrugsTotalCurrent, ref coreFieldCount, ref timeInterval, ref startDate, ref endDate, true);
                string sessionDatabase = Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite;
                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(sessionDatabase, false)))
                {
                    connection.Open();
                    using (var drop = new SQLiteCommand($"DROP TABLE IF EXISTS [{tableName}]", connection)) drop.ExecuteNonQuery();
                }
                SQLite_Database.CreateSQLiteTableDef(sessionDatabase, tableName, m1_OutputFileFields);
                theFields = RemoveRowIndexField(m1_OutputFileFields);
                return tableName;
            }

            /// <summary>Writes the isolate the reader is on into the listing: each listing field the record holds.</summary>
            internal static void AddIsolateToListing(SQLiteConnection connection, SQLiteDataReader inputReader)
            {
                if (string.IsNullOrEmpty(s_lineListingTableName)) return;
                if (s_lineListingInsertCmd == null)
                {
                    var parameters = new Dictionary<string, int>();
                    s_lineListingInsertCmd = SQLite_Database.CreateInsertCommand(connection, s_lineListingTableName, s_lineListingFields, ref parameters);
                    s_lineListingParameterNames = parameters.OrderBy(parameter => parameter.Value).Select(parameter => parameter.Key.TrimStart('@')).ToList();
                }
                var columns = new HashSet<string>(Enumerable.Range(0, inputReader.FieldCount).Select(inputReader.GetName), StringComparer.OrdinalIgnoreCase);
                // With "Test interpretations" the antibiotic columns list the interpretations read for the record, not its
                // results; with the engine's breakpoints (additional ones, in its order of preference) the first that applies.
                var interpretations = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                if (Globals.s_analysisOptions.LineListTestInterpretations)
                {
                    for (int i = 1; i < Globals.s_analysisCurrentLabDrugs.Length && i < s_analysisLabDrugs.Length; i++)
                    {
                        CurrentDrug drug = Globals.s_analysisCurrentLabDrugs[i];
                        if (Globals.s_analysisOptions.UseDynamicBreakpoints)
                        {
                            foreach (CurrentDrug breakpoint in Globals.s_analysisCurrentDrugAdditionalBreakpoints.Skip(1))
                            {
                                if (breakpoint.DrugNumber == i && !string.IsNullOrEmpty(breakpoint.TestInterpretationRaw))
                                {
                                    drug = breakpoint;
                                    break;
                                }
                            }
                        }
                        interpretations[s_analysisLabDrugs[i].DrugCodeComplete ?? string.Empty] = Globals.s_analysisOptions.UseExpertInterpretations ? drug.TestInterpretationExpert : drug.TestInterpretationRaw;
                    }
                }
                ResetAllParameters(s_lineListingInsertCmd);
                int parameterIndex = 0;
                foreach (string fieldName in s_lineListingParameterNames)
                {
                    object value = interpretations.TryGetValue(fieldName, out string interpretation) ? interpretation : columns.Contains(fieldName) ? inputReader[fieldName] : null;
                    AddOrderedParameter(s_lineListingInsertCmd, value ?? DBNull.Value, ref parameterIndex);
                }
                s_lineListingInsertCmd.ExecuteNonQuery();
            }

            /// <summary>One row of the listing summary: the row values and the isolates and patients counted for them.</summary>
            internal static void VariableSumInfo(SQLiteConnection connection, string theSummaryValue1, string theSummaryValue2, string theSummaryValue3)
            {
                if (string.IsNullOrEmpty(s_lineListingSummaryTableName)) return;
                if (s_lineListingSummaryInsertCmd == null)
                {
                    s_lineListingSummaryInsertCmd = SQLite_Database.CreateInsertCommand(connection, s_lineListingSummaryTableName, s_lineListingSummaryFields, ref s_lineListingSummaryParameters);
                }
                ResetAllParameters(s_lineListingSummaryInsertCmd);
                var values = new Dictionary<string, object>
                {
                    ["@" + CommonFields.AnalysisOutput.MacroName] = Globals.Analysis.MacroName,
                    ["@ORGANISMS"] = SummarizedAnalysisOrganismsName(m1_CurrentAnalysisOrg.Name),
                    ["@ISOLATES"] = SummarizedAnalysisCriteria(),
                    ["@CODE1"] = theSummaryValue1,
                    ["@CODE2"] = theSummaryValue2,
                    ["@CODE3"] = theSummaryValue3,
                    ["@DESCRIPT1"] = SummaryDescription(m1_AnalysisSummaryRowVariable1, theSummaryValue1),
                    ["@DESCRIPT2"] = SummaryDescription(m1_AnalysisSummaryRowVariable2, theSummaryValue2),
                    ["@DESCRIPT3"] = SummaryDescription(m1_AnalysisSummaryRowVariable3, theSummaryValue3),
                    ["@NUMISOLATE"] = s_thisOrganismRecordCount,
                    ["@NUMPATIENT"] = s_thisOrganismPatientCount,
                    ["@" + CommonFields.AnalysisOutput.IsolatesPerPatient] = s_thisOrganismPatientCount > 0 ? (object)((double)s_thisOrganismRecordCount / s_thisOrganismPatientCount) : DBNull.Value,
                };
                // The summary columns: the patients, or the isolates with the summary by isolate option, of each column
                for (int column = 0; column <= CALNEVIO_Main.NumIsolateListingSummaryMax; column++)
                    values["@COLUMN" + column] = Globals.s_analysisOptions.LineListSummaryByIsolate ? Globals.s_numIsolatesByColumn[column] : Globals.s_numPatientsByColumn[column];
                foreach (var value in values)
                {
                    if (s_lineListingSummaryParameters.ContainsKey(value.Key)) AddParameterByName(s_lineListingSummaryInsertCmd, value.Key, s_lineListingSummaryParameters, value.Value ?? DBNull.Value);
                }
                s_lineListingSummaryInsertCmd.ExecuteNonQuery();
            }

            /// <summary>The description of a summary row value (organism name, code list text), as the other summaries write it.</summary>
            private static string SummaryDescription(int rowVariable, string summaryValue)
            {
                if (rowVariable <= 0 || string.IsNullOrEmpty(summaryValue)) return null;
                string description = string.Empty;
                GetCodeDescription(m1_AnalysisLabDataFields[rowVariable].dbName, summaryValue, ref description);
                return description;
            }

            /// <summary>The share of each summary row in all isolates and all patients of the listing summary, in percent
            /// (of the study that made one: the table of an earlier study may be gone with its session).</summary>
            internal static void CompleteListingSummary()
            {
                if (string.IsNullOrEmpty(s_lineListingSummaryTableName) || Globals.Analysis.Study != AnalysisStudyTypes.IsolateListingSummary && !Globals.Analysis.LineListingAndSummary) return;
                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
                {
                    connection.Open();
                    string sql = $"UPDATE [{s_lineListingSummaryTableName}] SET [PCTISOLATE] = 100.0 * [NUMISOLATE] / (SELECT NULLIF(SUM([NUMISOLATE]), 0) FROM [{s_lineListingSummaryTableName}]), " +
                        $"[PCTPATIENT] = 100.0 * [NUMPATIENT] / (SELECT NULLIF(SUM([NUMPATIENT]), 0) FROM [{s_lineListingSummaryTableName}])";
                    using (var update = new SQLiteCommand(sql, connection)) update.ExecuteNonQuery();
                }
            }
        }
    }
}
