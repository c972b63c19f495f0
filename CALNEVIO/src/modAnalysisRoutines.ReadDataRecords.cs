/*
 * Copies the isolate records of one analysis data file into the session's SQLite study table,
 * choosing how to read them by file format. For dBASE files a library reader filters organisms,
 * quality-control and screening specimens while reading. For Access and SQLite files those filters
 * become a parameterized WHERE clause on the isolates table. Every record that gets through goes
 * to IncludeRecordInAnalysis, which counts it and applies the text, date and antibiotic criteria;
 * included records are inserted through one prepared INSERT command in transactions of bounded
 * size. Both routines share the module's static counters, age bounds and field tables, so
 * CalculateStartEndAge must run before the first record is tested.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Reads the current analysis file (s_currentAnalysisFilename, format s_dataFileFormat) and
        /// appends its matching records to StudyDataTable. theOrganismCodeString holds
        /// tab-separated organism codes, and blank entries are ignored; when
        /// m1_CurrentAnalysisOrg.Code is ALL the string is not used at all. The method returns
        /// early when Globals.CancelAnalysis is set, after committing what was already inserted.
        /// </summary>
        private static void ReadDataRecords(ref string theOrganismCodeString)
        {
            long thisFileCountTot, thisFileCountOrg;
            bool[] implicatedAntibiotics = Array.Empty<bool>();
            string tempString = string.Empty;
            string sqlStatement = string.Empty;
            string valuesList = string.Empty;
            ExpertRule[] rules;

            // Must come first: it fills s_ageStartValue and s_ageEndValue, which
            // IncludeRecordInAnalysis passes to the text and date criteria check for every record.
            CalculateStartEndAge(ref Globals.s_criteria, ref m1_AnalysisLabDataFields, ref s_ageStartValue, ref s_ageEndValue);

            // Per-file totals, handed by reference to IncludeRecordInAnalysis, which adds one to
            // each for every record read.
            thisFileCountTot = 0;
            thisFileCountOrg = 0;
            // The selection counter for this file number is zeroed here and incremented in
            // IncludeRecordInAnalysis for each included record, so it ends as this file's included
            // count.
            s_thisFileCountOrgSelection[m1_AnalysisFileNumber] = 0;
            s_thisFileCountPatientSelection[m1_AnalysisFileNumber] = 0;

            rules = new ExpertRule[1];
            // Each case compares through a when guard. A null format becomes the empty string and,
            // like any unknown format, matches no case, so nothing is read.
            switch (s_dataFileFormat ?? "")
            {
                // dBASE: organism, QC and screening filtering happens inside the library reader,
                // so no SQL query is run against the source file.
                case var s when s == TorroTec.DataFileFormats.dBASE:
                    // A set, so a code that appears twice in the input, or also comes back as a
                    // replacement, reaches the reader only once; with ALL the set stays empty.
                    HashSet<string> organismCodes = new HashSet<string>();
                    if (m1_CurrentAnalysisOrg.Code != "ALL")
                    {
                        // A string ending in a tab yields a trailing empty entry after the split,
                        // and the Where below drops it along with any other blank entry.
                        string[] items = theOrganismCodeString.Split('\t');
                        foreach (var orgKey in items.Where(o => !string.IsNullOrWhiteSpace(o)))
                        {
                            organismCodes.Add(orgKey);
                            // Adds the codes returned by the reverse replacement lookup for each
                            // requested code, so records stored under those codes are read as
                            // well; a null result adds nothing.
                            var replacements = TorroTec.CodeLookup.OrganismReplacementReverseLookup(orgKey, Globals.s_allOrganismsTable);
                            if (replacements != null)
                            {
                                foreach (var repl in replacements)
                                    organismCodes.Add(repl);
                            }
                        }
                    }
                    // Collects the source column names present in this file. Index 0 of the field
                    // tables is skipped, and m1_AnalysisLabDataFieldsOtherInfo is read with the
                    // same index, so both tables must stay parallel.
                    var dbFieldNames = new List<string>();
                    for (int iLoop = 1; iLoop <= m1_AnalysisLabDataFields.Count() - 1; iLoop++)
                        if (m1_AnalysisLabDataFieldsOtherInfo[iLoop].FieldFoundInFile)
                            dbFieldNames.Add(m1_AnalysisLabDataFields[iLoop].dbName);

                    // Age group and hospital day become extra study-table columns only when the
                    // laboratory's field numbering has them (number above zero). Their parameters
                    // use fixed names instead of numbered ones.
                    var tempTable = new List<string>();
                    var tempTableParam = new List<string>();
                    if (s_labFieldsFieldNumber.AgeGroup > 0)
                    {
                        tempTable.Add(TorroTec.CommonFields.Origin.AgeGroup);
                        tempTableParam.Add("@ageGroup");
                    }
                    if (s_labFieldsFieldNumber.HospitalDay > 0)
                    {
                        tempTable.Add(TorroTec.CommonFields.Specimen.HospitalDay);
                        tempTableParam.Add("@hospDay");
                    }

                    // One numbered parameter per copied field, in the same order as dbFieldNames,
                    // so @0 binds the first found field, @1 the second, and so on.
                    var paramList = new List<string>();
                    for (int iLoop = 0; iLoop <= dbFieldNames.Count - 1; iLoop++)
                        paramList.Add($"@{iLoop}");

                    // Builds the insert with the found fields first and the extras after them.
                    // Example: three found fields plus an age group give columns [f1], [f2], [f3]
                    // and the age group column, with values @0, @1, @2, @ageGroup.
                    string insertColumns = string.Join(", ", dbFieldNames.Concat(tempTable).Select(f => $"[{f}]"));
                    string insertValues = string.Join(", ", paramList.Concat(tempTableParam));
                    string copySqlStmt = $"INSERT INTO [{StudyDataTable}] ({insertColumns}) VALUES ({insertValues})";

                    // The reader gets the OEM encoding for the laboratory's country code, the
                    // organism set and the two exclusion flags. Disposing it at the end of the
                    // block closes the file.
                    using (var dbReader = new TorroTec.dBASE_Library.Reader(s_currentAnalysisFilename.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode), organismCodes, Globals.Analysis.ExcludeQC, Globals.Analysis.ExcludeScreening, null))
                    {
                        using (var sqlCon = new SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite)))
                        {
                            sqlCon.Open();
                            // All inserts run inside a transaction. sqlTran is reassigned after
                            // each batch commit, so the finally block always commits whichever
                            // transaction is current at that moment.
                            var sqlTran = sqlCon.BeginTransaction();
                            try
                            {
                                using (var sqlCmd = new SQLiteCommand(copySqlStmt, sqlCon))
                                {
                                    // Parameters are added in the same order as the placeholders
                                    // in copySqlStmt: numbered ones first, then the fixed extras.
                                    for (int iLoop = 0; iLoop <= paramList.Count - 1; iLoop++)
                                        sqlCmd.Parameters.Add(new SQLiteParameter(paramList[iLoop]));
                                    foreach (var p in tempTableParam)
                                        sqlCmd.Parameters.Add(new SQLiteParameter(p));
                                    // Prepared once and reused for every record.
                                    // AddRecordToAnalysisTempFile receives this command together
                                    // with each included record.
                                    sqlCmd.Prepare();

                                    int rowCount = 0;
                                    // GetNextRecord returns null at the end of the file, which
                                    // ends the loop. Each record is a field dictionary, so the
                                    // criteria check receives it as recordValues with a null
                                    // reader.
                                    var rec = dbReader.GetNextRecord();
                                    while (rec != null)
                                    {
                                        // Counts the record and applies the criteria. Only records
                                        // that pass are inserted and counted toward the current
                                        // batch.
                                        if (IncludeRecordInAnalysis(ref thisFileCountTot, ref thisFileCountOrg, implicatedAntibiotics, null, rec))
                                        {
                                            AddRecordToAnalysisTempFile(rec, sqlCmd);
                                            rowCount++;
                                            // Commits every MaximumInsertTransactionRows inserted
                                            // rows and starts a new transaction, so no single
                                            // transaction grows with the file size. rowCount
                                            // counts inserted rows only, not records read.
                                            if (rowCount >= TorroTec.SQLite_Database.MaximumInsertTransactionRows)
                                            {
                                                sqlTran.Commit();
                                                sqlTran.Dispose();
                                                sqlTran = sqlCon.BeginTransaction();
                                                rowCount = 0;
                                            }
                                        }
                                        // Progress cadence: while fewer than 1000 records have
                                        // been read, totals print every 100th record, and after
                                        // that every 1000th. Example: 300 prints, 350 does not,
                                        // 1500 does not, 2000 prints. The counter was already
                                        // raised for this record inside IncludeRecordInAnalysis.
                                        if (s_iterationCountTotal < 1000 && s_iterationCountTotal % 100 == 0 ||
                                            s_iterationCountTotal >= 1000 && s_iterationCountTotal % 1000 == 0)
                                            PrintAnalysisRunningTotals(false, s_iterationCountTotal, "");
                                        // Leaving here still runs the finally block below, which
                                        // commits the rows inserted so far, and the using blocks
                                        // close the reader and the connection.
                                        if (Globals.CancelAnalysis) return;
                                        rec = dbReader.GetNextRecord();
                                    }
                                }
                            }
                            finally
                            {
                                // Commits the last partial batch. It also runs on cancellation or
                                // an exception, so rows already inserted are kept rather than
                                // rolled back.
                                sqlTran.Commit();
                                sqlTran.Dispose();
                            }
                        }
                    }
                    break;

                // Access: the filtering runs as an OLE DB query, followed by the same
                // insert-and-batch loop used for dBASE.
                case var s when s == TorroTec.DataFileFormats.Access:
                    // Selected columns and insert parameters are built exactly as in the dBASE
                    // branch, so the reader's column order matches @0, @1 and onward.
                    var selectFields = new List<string>();
                    for (int iLoop = 1; iLoop <= m1_AnalysisLabDataFields.Count() - 1; iLoop++)
                        if (m1_AnalysisLabDataFieldsOtherInfo[iLoop].FieldFoundInFile)
                            selectFields.Add(m1_AnalysisLabDataFields[iLoop].dbName);

                    var paramsAccess = new List<string>();
                    for (int iLoop = 0; iLoop <= selectFields.Count - 1; iLoop++)
                        paramsAccess.Add($"@{iLoop}");

                    string selectStmt = string.Format("SELECT {0} FROM [{1}]",
                        string.Join(", ", selectFields.Select(f => $"[{f}]")), TorroTec.DatabaseHelper.IsolatesTableName);

                    var whereAccess = new List<string>();
                    var orgListAccess = new List<string>();
                    // With ALL the organism list stays empty, so no organism clause and no
                    // organism parameters are produced.
                    if (m1_CurrentAnalysisOrg.Code != "ALL")
                    {
                        orgListAccess = theOrganismCodeString.Split('\t').Where(o => !string.IsNullOrWhiteSpace(o)).ToList();
                        var replacementList = new List<string>();
                        foreach (var orgCode in orgListAccess)
                        {
                            var replacements = TorroTec.CodeLookup.OrganismReplacementReverseLookup(orgCode, Globals.s_allOrganismsTable);
                            if (replacements != null)
                                replacementList.AddRange(replacements);
                        }
                        // Replacement codes are gathered in a separate list and appended after the
                        // loop, because adding to orgListAccess while enumerating it would throw.
                        orgListAccess.AddRange(replacementList);
                        // OLE DB binds parameters by position, so one ? is written per organism
                        // code and the values are added later in this same order.
                        whereAccess.Add(string.Format("LCASE([{0}]) IN ({1})",
                            TorroTec.CommonFields.Microbiology.Organism,
                            string.Join(", ", orgListAccess.Select(o => "?"))));
                    }
                    // Each exclusion clause keeps rows whose field is null or blank, so only rows
                    // holding one of the listed values are dropped. A clause is added only when
                    // its field is mapped and present in the file.
                    if (Globals.Analysis.ExcludeQC)
                    {
                        if (s_labFieldsFieldNumber.SpecimenTypeNumber > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                        {
                            // Placeholders for the specimen type values excluded as quality
                            // control. For laboratory code NAR in country USA a fourth value, x,
                            // is added.
                            var qcVals = new List<string>(3) { "@ninetyNine", "@seventyFour", "@seventyFive" };
                            if (Globals.Laboratory.LaboratoryCode == "NAR" && Globals.Laboratory.CountryCode == "USA")
                                qcVals.Add("@x");
                            whereAccess.Add(string.Format("([{0}] IS NULL OR TRIM([{0}]) = '' OR LCASE(TRIM([{0}])) NOT IN ({1}))",
                                TorroTec.CommonFields.Hidden.SpecimenTypeNumeric,
                                string.Join(", ", qcVals)));
                        }
                        // Drops rows whose trimmed, lowercased department equals the bound value
                        // lab.
                        if (s_labFieldsFieldNumber.Department > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Department].FieldFoundInFile)
                            whereAccess.Add(string.Format("([{0}] IS NULL OR TRIM([{0}]) = '' OR LCASE(TRIM([{0}])) <> @lab)",
                                TorroTec.CommonFields.Location.Department));
                    }
                    // Screening exclusion uses the same specimen type field as the QC clause, with
                    // three further values bound later.
                    if (Globals.Analysis.ExcludeScreening &&
                        s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                        m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                    {
                        whereAccess.Add(string.Format("([{0}] IS NULL OR TRIM([{0}]) = '' OR TRIM([{0}]) NOT IN (@seventy, @seventyOne, @seventyTwo))",
                            TorroTec.CommonFields.Hidden.SpecimenTypeNumeric));
                    }
                    // All conditions are joined with AND; if there are none, the whole isolates
                    // table is read.
                    if (whereAccess.Count > 0)
                        selectStmt += $" WHERE {string.Join(" AND ", whereAccess)}";

                    // Extra study-table columns for age group and hospital day, decided by the
                    // same field numbers as in the dBASE branch.
                    var tempTableAccess = new List<string>();
                    var tempTableParamAccess = new List<string>();
                    if (s_labFieldsFieldNumber.AgeGroup > 0)
                    {
                        tempTableAccess.Add(TorroTec.CommonFields.Origin.AgeGroup);
                        tempTableParamAccess.Add("@ageGroup");
                    }
                    if (s_labFieldsFieldNumber.HospitalDay > 0)
                    {
                        tempTableAccess.Add(TorroTec.CommonFields.Specimen.HospitalDay);
                        tempTableParamAccess.Add("@hospDay");
                    }
                    string insertColumnsAccess = string.Join(", ", selectFields.Concat(tempTableAccess).Select(f => $"[{f}]"));
                    string insertValuesAccess = string.Join(", ", paramsAccess.Concat(tempTableParamAccess));
                    string copySqlStmtAccess = $"INSERT INTO [{StudyDataTable}] ({insertColumnsAccess}) VALUES ({insertValuesAccess})";

                    // The connection string is derived from the file path by the library helper.
                    // The connection closes when the using block ends.
                    string connectionStringAccess = TorroTec.DatabaseHelper.GetConnectionString(s_currentAnalysisFilename.FullPath);
                    using (var srcConn = new OleDbConnection(connectionStringAccess))
                    {
                        srcConn.Open();
                        using (var srcCmd = new OleDbCommand(selectStmt, srcConn))
                        {
                            // Values must be added in the order their placeholders appear in the
                            // WHERE clause: organisms, QC values, department, then screening
                            // values. Each block repeats the condition that wrote its
                            // placeholders, so the counts match.
                            if (m1_CurrentAnalysisOrg.Code != "ALL")
                                foreach (var orgCode in orgListAccess)
                                    srcCmd.Parameters.AddWithValue("?", orgCode);
                            if (Globals.Analysis.ExcludeQC)
                            {
                                if (s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                    m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                                {
                                    srcCmd.Parameters.AddWithValue("@ninetyNine", "99");
                                    srcCmd.Parameters.AddWithValue("@seventyFour", "74");
                                    srcCmd.Parameters.AddWithValue("@seventyFive", "75");
                                    if (Globals.Laboratory.LaboratoryCode == "NAR" && Globals.Laboratory.CountryCode == "USA")
                                        srcCmd.Parameters.AddWithValue("@x", "x");
                                }
                                if (s_labFieldsFieldNumber.Department > 0 &&
                                    m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Department].FieldFoundInFile)
                                    srcCmd.Parameters.AddWithValue("@lab", "lab");
                            }
                            if (Globals.Analysis.ExcludeScreening &&
                                s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                            {
                                srcCmd.Parameters.AddWithValue("@seventy", "70");
                                srcCmd.Parameters.AddWithValue("@seventyOne", "71");
                                srcCmd.Parameters.AddWithValue("@seventyTwo", "72");
                            }
                            // The source reader stays open for the whole copy while the session
                            // SQLite file is written over a separate connection.
                            using (var reader = srcCmd.ExecuteReader())
                            {
                                // With no matching rows the session database is never opened and
                                // no transaction is started.
                                if (reader.HasRows)
                                {
                                    using (var sqlCon = new SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite)))
                                    {
                                        sqlCon.Open();
                                        // As in the dBASE branch, sqlTran is replaced after each
                                        // batch commit, and the finally block commits whichever
                                        // one is current.
                                        var sqlTran = sqlCon.BeginTransaction();
                                        try
                                        {
                                            using (var sqlCmd = new SQLiteCommand(copySqlStmtAccess, sqlCon))
                                            {
                                                for (int iLoop = 0; iLoop <= paramsAccess.Count - 1; iLoop++)
                                                    sqlCmd.Parameters.Add(new SQLiteParameter(paramsAccess[iLoop]));
                                                foreach (var p in tempTableParamAccess)
                                                    sqlCmd.Parameters.Add(new SQLiteParameter(p));
                                                sqlCmd.Prepare();

                                                int rowCount = 0;
                                                // Each row is passed as the reader itself with a
                                                // null dictionary, so the criteria check and the
                                                // insert read the current row's columns.
                                                while (reader.Read())
                                                {
                                                    if (IncludeRecordInAnalysis(ref thisFileCountTot, ref thisFileCountOrg, implicatedAntibiotics, reader, null))
                                                    {
                                                        AddRecordToAnalysisTempFile(reader, sqlCmd);
                                                        rowCount++;
                                                        if (rowCount >= TorroTec.SQLite_Database.MaximumInsertTransactionRows)
                                                        {
                                                            sqlTran.Commit();
                                                            sqlTran.Dispose();
                                                            sqlTran = sqlCon.BeginTransaction();
                                                            rowCount = 0;
                                                        }
                                                    }
                                                    if (s_iterationCountTotal < 1000 && s_iterationCountTotal % 100 == 0 ||
                                                        s_iterationCountTotal >= 1000 && s_iterationCountTotal % 1000 == 0)
                                                        PrintAnalysisRunningTotals(false, s_iterationCountTotal, "");
                                                    // Cancellation returns at once; the finally block
                                                    // below commits what was inserted, and the readers
                                                    // and connections are disposed.
                                                    if (Globals.CancelAnalysis) return;
                                                }
                                            }
                                        }
                                        finally
                                        {
                                            // Commits the last batch even after cancellation or an
                                            // error, so inserted rows stay.
                                            if (sqlTran != null) { sqlTran.Commit(); sqlTran.Dispose(); }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    break;

                // SQLite: like the Access branch, but parameters are bound by name, so each
                // organism code gets its own named placeholder.
                case var s when s == TorroTec.DataFileFormats.SQLite:
                    var selectFieldsSQLite = new List<string>();
                    for (int iLoop = 1; iLoop <= m1_AnalysisLabDataFields.Count() - 1; iLoop++)
                        if (m1_AnalysisLabDataFieldsOtherInfo[iLoop].FieldFoundInFile)
                            selectFieldsSQLite.Add(m1_AnalysisLabDataFields[iLoop].dbName);

                    var paramsSQLite = new List<string>();
                    for (int iLoop = 0; iLoop <= selectFieldsSQLite.Count - 1; iLoop++)
                        paramsSQLite.Add($"@{iLoop}");

                    string selectStmtSQLite = string.Format("SELECT {0} FROM [{1}]",
                        string.Join(", ", selectFieldsSQLite.Select(f => $"[{f}]")), TorroTec.DatabaseHelper.IsolatesTableName);

                    var whereSQLite = new List<string>();
                    var orgListSQLite = new List<string>();
                    // With ALL no organism clause is added, so every organism in the file is read.
                    if (m1_CurrentAnalysisOrg.Code != "ALL")
                    {
                        // Distinct removes repeated input codes so that no parameter name is
                        // produced twice.
                        orgListSQLite = theOrganismCodeString.Split('\t').Where(o => !string.IsNullOrWhiteSpace(o)).Distinct().ToList();
                        var replacementListSQLite = new List<string>();
                        foreach (var orgCode in orgListSQLite)
                        {
                            var replacements = TorroTec.CodeLookup.OrganismReplacementReverseLookup(orgCode, Globals.s_allOrganismsTable);
                            if (replacements != null)
                                replacementListSQLite.AddRange(replacements);
                        }
                        orgListSQLite.AddRange(replacementListSQLite);
                        // A second Distinct is needed because a replacement may equal a requested
                        // code or another replacement.
                        orgListSQLite = orgListSQLite.Distinct().ToList();
                        // Turns each code into a parameter name by replacing - with _negative and
                        // + with _positive, then trimming; for example, code ab- becomes
                        // @ab_negative. The lowercased column is compared with the codes as
                        // listed.
                        whereSQLite.Add(string.Format("LOWER([{0}]) IN ({1})",
                            TorroTec.CommonFields.Microbiology.Organism,
                            string.Join(", ", orgListSQLite.Select(o => $"@{o.Replace("-", "_negative").Replace("+", "_positive").Trim()}"))));
                    }
                    // The QC, department and screening clauses match the Access branch, using
                    // SQLite's LOWER in place of LCASE.
                    if (Globals.Analysis.ExcludeQC)
                    {
                        if (s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                            m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                        {
                            var qcVals = new List<string>(3) { "@ninetyNine", "@seventyFour", "@seventyFive" };
                            if (Globals.Laboratory.LaboratoryCode == "NAR" && Globals.Laboratory.CountryCode == "USA")
                                qcVals.Add("@x");
                            whereSQLite.Add(string.Format("([{0}] IS NULL OR TRIM([{0}]) = '' OR LOWER(TRIM([{0}])) NOT IN ({1}))",
                                TorroTec.CommonFields.Hidden.SpecimenTypeNumeric,
                                string.Join(", ", qcVals)));
                        }
                        if (s_labFieldsFieldNumber.Department > 0 &&
                            m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Department].FieldFoundInFile)
                            whereSQLite.Add(string.Format("([{0}] IS NULL OR TRIM([{0}]) = '' OR LOWER(TRIM([{0}])) <> @lab)",
                                TorroTec.CommonFields.Location.Department));
                    }
                    if (Globals.Analysis.ExcludeScreening &&
                        s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                        m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                    {
                        whereSQLite.Add(string.Format("([{0}] IS NULL OR TRIM([{0}]) = '' OR TRIM([{0}]) NOT IN (@seventy, @seventyOne, @seventyTwo))",
                            TorroTec.CommonFields.Hidden.SpecimenTypeNumeric));
                    }
                    // Without conditions the query reads the whole isolates table.
                    if (whereSQLite.Count > 0)
                        selectStmtSQLite += $" WHERE {string.Join(" AND ", whereSQLite)}";

                    var tempTableSQLite = new List<string>();
                    var tempTableParamSQLite = new List<string>();
                    if (s_labFieldsFieldNumber.AgeGroup > 0)
                    {
                        tempTableSQLite.Add(TorroTec.CommonFields.Origin.AgeGroup);
                        tempTableParamSQLite.Add("@ageGroup");
                    }
                    if (s_labFieldsFieldNumber.HospitalDay > 0)
                    {
                        tempTableSQLite.Add(TorroTec.CommonFields.Specimen.HospitalDay);
                        tempTableParamSQLite.Add("@hospDay");
                    }
                    string insertColumnsSQLite = string.Join(", ", selectFieldsSQLite.Concat(tempTableSQLite).Select(f => $"[{f}]"));
                    string insertValuesSQLite = string.Join(", ", paramsSQLite.Concat(tempTableParamSQLite));
                    string copySqlStmtSQLite = $"INSERT INTO [{StudyDataTable}] ({insertColumnsSQLite}) VALUES ({insertValuesSQLite})";

                    // The source file is opened as its own SQLite connection, separate from the
                    // session database that receives the rows.
                    using (var sourceConn = new SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(s_currentAnalysisFilename.FullPath)))
                    {
                        sourceConn.Open();
                        using (var sqlCmd2 = new SQLiteCommand(selectStmtSQLite, sourceConn))
                        {
                            // Binds each organism code under the same derived name used in the IN
                            // list, so the two name mappings must stay identical.
                            if (m1_CurrentAnalysisOrg.Code != "ALL")
                                foreach (var orgCode in orgListSQLite)
                                    sqlCmd2.Parameters.AddWithValue(string.Format("@{0}", orgCode.Replace("-", "_negative").Replace("+", "_positive").Trim()), orgCode);
                            if (Globals.Analysis.ExcludeQC)
                            {
                                if (s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                    m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                                {
                                    sqlCmd2.Parameters.AddWithValue("@ninetyNine", "99");
                                    sqlCmd2.Parameters.AddWithValue("@seventyFour", "74");
                                    sqlCmd2.Parameters.AddWithValue("@seventyFive", "75");
                                    if (Globals.Laboratory.LaboratoryCode == "NAR" && Globals.Laboratory.CountryCode == "USA")
                                        sqlCmd2.Parameters.AddWithValue("@x", "x");
                                }
                                if (s_labFieldsFieldNumber.Department > 0 &&
                                    m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Department].FieldFoundInFile)
                                    sqlCmd2.Parameters.AddWithValue("@lab", "lab");
                            }
                            if (Globals.Analysis.ExcludeScreening &&
                                s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                            {
                                sqlCmd2.Parameters.AddWithValue("@seventy", "70");
                                sqlCmd2.Parameters.AddWithValue("@seventyOne", "71");
                                sqlCmd2.Parameters.AddWithValue("@seventyTwo", "72");
                            }
                            using (var sqlReader = sqlCmd2.ExecuteReader())
                            {
                                // No rows means no session connection or transaction is opened.
                                if (sqlReader.HasRows)
                                {
                                    using (var targetCon = new SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite)))
                                    {
                                        targetCon.Open();
                                        var sqlTran = targetCon.BeginTransaction();
                                        try
                                        {
                                            using (var insertCmd = new SQLiteCommand(copySqlStmtSQLite, targetCon))
                                            {
                                                for (int iLoop = 0; iLoop <= paramsSQLite.Count - 1; iLoop++)
                                                    insertCmd.Parameters.Add(new SQLiteParameter(paramsSQLite[iLoop]));
                                                foreach (var p in tempTableParamSQLite)
                                                    insertCmd.Parameters.Add(new SQLiteParameter(p));
                                                insertCmd.Prepare();

                                                int rowCount = 0;
                                                // Same per-row work as the other branches: criteria,
                                                // insert, batch commit, progress output and
                                                // cancellation check.
                                                while (sqlReader.Read())
                                                {
                                                    if (IncludeRecordInAnalysis(ref thisFileCountTot, ref thisFileCountOrg, implicatedAntibiotics, sqlReader, null))
                                                    {
                                                        AddRecordToAnalysisTempFile(sqlReader, insertCmd);
                                                        rowCount++;
                                                        if (rowCount >= TorroTec.SQLite_Database.MaximumInsertTransactionRows)
                                                        {
                                                            sqlTran.Commit();
                                                            sqlTran.Dispose();
                                                            sqlTran = targetCon.BeginTransaction();
                                                            rowCount = 0;
                                                        }
                                                    }
                                                    if (s_iterationCountTotal < 1000 && s_iterationCountTotal % 100 == 0 ||
                                                        s_iterationCountTotal >= 1000 && s_iterationCountTotal % 1000 == 0)
                                                        PrintAnalysisRunningTotals(false, s_iterationCountTotal, "");
                                                    // Returning here still commits the open batch in the
                                                    // finally block.
                                                    if (Globals.CancelAnalysis) return;
                                                }
                                            }
                                        }
                                        finally
                                        {
                                            // Commits the last partial batch, also on cancellation
                                            // or an exception.
                                            sqlTran.Commit();
                                            sqlTran.Dispose();
                                        }
                                    }
                                }
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Decides whether one record joins the analysis. Exactly one of reader and recordValues
        /// carries the record: the Access and SQLite branches pass a reader, and the dBASE branch
        /// passes a dictionary. Returns true when the record passes every criterion that applies.
        /// </summary>
        private static bool IncludeRecordInAnalysis(ref long thisFileCountTot, ref long thisFileCountOrg, bool[] implicatedAntibiotics, IDataReader reader, Dictionary<string, object> recordValues)
        {
            bool includeRecord = true;

            // All four counters rise before any test, so they count records read, whether or not
            // they are included. s_iterationCountTotal drives the progress cadence in
            // ReadDataRecords.
            s_iterationCountTotal++;
            thisFileCountTot += 1L;
            s_iterationCountOrg++;
            thisFileCountOrg += 1L;

            // Criteria lists start at index 1, so a count of one or less means no text or date
            // criteria were set and the record is kept at this step.
            if (Globals.s_criteria.Count() > 1)
                CheckTextAndDateCriteriaAgainstReader("DATA ANALYSIS", false, Globals.s_criteria, Globals.Analysis.OrCriteria, m1_AnalysisLabDataFields, m1_AnalysisLabDataFieldsOtherInfo, reader, recordValues, ref includeRecord, s_ageStartValue, s_ageEndValue);

            // Antibiotic criteria are skipped when organisms are grouped, and they need at least
            // one entry beyond index 0.
            if (!s_groupOrganisms && Globals.s_drugCriteria.Count() > 1)
            {
                string analysisTitle = "DATA ANALYSIS";
                // In AND mode the antibiotic check runs on a record already accepted by the text
                // and date criteria, and it may set includeRecord to false.
                if (!Globals.Analysis.OrCriteria)
                {
                    if (includeRecord)
                        CheckAntibioticCriteria(ref analysisTitle, ref s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, ref Globals.s_drugCriteria, ref Globals.Analysis.OrCriteria, ref includeRecord, false, ref implicatedAntibiotics, reader, recordValues);
                }
                else if (!includeRecord)
                    CheckAntibioticCriteria(ref analysisTitle, ref s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, ref Globals.s_drugCriteria, ref Globals.Analysis.OrCriteria, ref includeRecord, false, ref implicatedAntibiotics, reader, recordValues);
            }

            // Included records are counted both overall and for this file number.
            if (includeRecord)
            {
                s_iterationCountOrgSelection++;
                s_thisFileCountOrgSelection[m1_AnalysisFileNumber]++;
            }

            // The same value tells ReadDataRecords whether to insert the record.
            return includeRecord;
        }
    }
}
