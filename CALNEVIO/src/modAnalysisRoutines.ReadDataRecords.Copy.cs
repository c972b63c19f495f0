/*
 * Reads the records of the current analysis file, which may be dBASE, Access or SQLite, and hands
 * each record accepted by IncludeRecordInAnalysis to AddRecordToAnalysisTempFile with a prepared
 * INSERT into StudyDataTable in the session's temporary SQLite database. Each format branch builds
 * the list of lab fields found in the file, adds optional age-group and hospital-day columns, and
 * derives a matching column list and parameter list. For Access and SQLite sources the organism,
 * QC and screening filters become WHERE conditions on the SELECT. For dBASE they are passed to the
 * reader. Inserts are committed in batches of SQLite_Database.MaximumInsertTransactionRows, plus a
 * final commit, while the loop prints running totals and stops when Globals.CancelAnalysis is set.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Linq;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// theOrganismCodeString holds tab-separated organism codes and is only read when the
        /// current analysis organism code is not "ALL". It is passed by ref but never reassigned in
        /// this method.
        /// </summary>
        private static void ReadDataRecords(ref string theOrganismCodeString)
        {
            // An empty flag array is passed unchanged to every IncludeRecordInAnalysis call in all
            // three branches.
            bool[] recordFlags = Array.Empty<bool>();
            // The age start and end bounds are filled from the criteria and lab field definitions
            // before any record is read, so they are ready for the per-record checks that follow.
            CalculateStartEndAge(ref Globals.s_criteria, ref m1_AnalysisLabDataFields, ref s_ageStartValue, ref s_ageEndValue);
            // These two counters are locals passed by ref to IncludeRecordInAnalysis, so their
            // counts accumulate over every record of this one file.
            long thisFileCountStudiedOrgs = 0L;
            long numOfPatientSelection = 0L;
            // Resets the per-file selection slots for the file currently being analysed, indexed
            // by m1_AnalysisFileNumber, before counting starts.
            s_thisFileCountOrgSelection[m1_AnalysisFileNumber] = 0L;
            s_thisFileCountPatientSelection[m1_AnalysisFileNumber] = 0L;

            // A null format is turned into an empty string for the comparisons. A format that
            // matches none of the three cases reads nothing and inserts nothing.
            switch (s_dataFileFormat ?? "")
            {
                case var case1 when case1 == (DataFileFormats.dBASE ?? ""):
                    {
                        // A HashSet stores each code once, even when it appears twice in the input
                        // string or is also returned as an alternative code. When the organism is
                        // "ALL" the set stays empty.
                        HashSet<string> organismCodes_dBase = [];

                        if (m1_CurrentAnalysisOrg.Code != "ALL")
                        {
                            // Splits on the tab character and drops blank entries. For example,
                            // "ABC\t\tDEF\t" yields "ABC" and "DEF".
                            IEnumerable<string> filteredOrganismCodes = from o in theOrganismCodeString.Split(Conversions.ToChar("\t"))
                                                                        where !string.IsNullOrWhiteSpace(o)
                                                                        select o;
                            foreach (string o_organismCode in filteredOrganismCodes)
                            {
                                organismCodes_dBase.Add(o_organismCode);
                                // The reverse lookup can return null. When it returns alternative
                                // codes, they are added to the same set, so records stored under a
                                // replacement code are also selected.
                                var orgReverseLookup = CodeLookup.OrganismReplacementReverseLookup(o_organismCode, Globals.s_allOrganismsTable);
                                if (orgReverseLookup != null)
                                {
                                    foreach (var alternativeCode in orgReverseLookup)
                                        organismCodes_dBase.Add(alternativeCode);
                                }
                            }
                        }

                        // ===============================
                        // Build field lists
                        // ===============================

                        var dataFields = new List<string>();
                        // The loop starts at index 1, so element 0 of the field arrays is never
                        // used. Only fields marked as found in the file are kept, and their order
                        // fixes both the INSERT column order and the @0, @1, ... placeholder
                        // indexes.
                        for (int i = 1; i <= m1_AnalysisLabDataFields.Count() - 1; ++i)
                        {
                            if (m1_AnalysisLabDataFieldsOtherInfo[i].FieldFoundInFile)
                            {
                                dataFields.Add(m1_AnalysisLabDataFields[i].dbName);
                            }
                        }

                        // Synthetic columns are not read from the file. Each is added only when
                        // its field number is above zero, and a name and its placeholder are
                        // always appended as a pair so the column list and value list stay
                        // aligned.
                        var syntheticFields = new List<string>();  
                        var syntheticFieldsPlaceholders = new List<string>();                       

                        if (s_labFieldsFieldNumber.AgeGroup > 0)
                        {
                            syntheticFields.Add(CommonFields.Origin.AgeGroup);
                            syntheticFieldsPlaceholders.Add("@ageGroup");
                        }
                        if (s_labFieldsFieldNumber.HospitalDay > 0)
                        {
                            syntheticFields.Add(CommonFields.Specimen.HospitalDay);
                            syntheticFieldsPlaceholders.Add("@hospDay");
                        }

                        var recordFieldList = new List<string>();
                        // One positional placeholder is created per data field, so placeholder @i
                        // always corresponds to dataFields[i].
                        for (int i = 0; i <= dataFields.Count - 1; ++i)
                        {
                            recordFieldList.Add($"@{i}");
                        }

                        // Example: found fields A, B, C plus an age group give columns "[A], [B],
                        // [C], [<age group column>]" and values "@0, @1, @2, @ageGroup". Synthetic
                        // columns always come after the data fields in both lists.
                        var insertSQLFieldsList = string.Join(", ", dataFields.Concat(syntheticFields).Select(f => $"[{f}]"));
                        var insertSQLFieldsValuesList = string.Join(", ", recordFieldList.Concat(syntheticFieldsPlaceholders));

                        var insertSql = $"INSERT INTO [{StudyDataTable}] ({insertSQLFieldsList}) VALUES ({insertSQLFieldsValuesList})";

                        // Organism selection and the QC and screening exclusions are handled by
                        // the dBASE reader itself, through the code set and the two flags, rather
                        // than by SQL. The encoding argument comes from the laboratory's country
                        // code.
                        using (var dbaseReader = new dBASE_Library.Reader(s_currentAnalysisFilename.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode), organismCodes_dBase, Globals.Analysis.ExcludeQC, Globals.Analysis.ExcludeScreening, null))
                        {
                            // Inserts go to the session database at TemporaryFilesPath plus
                            // TempFileCalnevioSessionSQLite, not to the source file.
                            using (var conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite)))
                            {
                                conn.Open();
                                // One transaction is kept open across many inserts and is swapped
                                // for a fresh one after each full batch. oTransx is reassigned
                                // inside the loop, so the finally block commits whichever
                                // transaction is current.
                                SQLiteTransaction oTransx = conn.BeginTransaction();

                                try
                                {
                                    // Parameters are created once, without values, in exactly the
                                    // order of the VALUES list. The command is then prepared and
                                    // the same statement is reused for every record passed to
                                    // AddRecordToAnalysisTempFile.
                                    using (var insertCmd = new SQLiteCommand(insertSql, conn))
                                    {
                                        // Add parameters once
                                        for (int i = 0; i <= recordFieldList.Count - 1; ++i)
                                            insertCmd.Parameters.Add(new SQLiteParameter(recordFieldList[i]));
                                        foreach (var field in syntheticFieldsPlaceholders)
                                            insertCmd.Parameters.Add(new SQLiteParameter(field));

                                        insertCmd.Prepare();

                                        int insertCounter = 0;
                                        // GetNextRecord returns one record as a field-name
                                        // dictionary and returns null after the last record, which
                                        // ends the while loop.
                                        Dictionary<string, object>? recordFields = dbaseReader.GetNextRecord(m_GetDataRecordSize: false, m_FieldReplacementDict: null, m_isNewRecord: false);
                                        while (recordFields != null)
                                        {
                                            // For dBASE, the record dictionary is passed and the
                                            // data-reader argument is null. The Access and SQLite
                                            // branches do the reverse.
                                            if (IncludeRecordInAnalysis(ref thisFileCountStudiedOrgs, ref numOfPatientSelection, recordFlags, null, recordFields))
                                            {
                                                AddRecordToAnalysisTempFile(recordFields, insertCmd);
                                                insertCounter += 1;
                                                // Only included records count towards a batch. For
                                                // example, with a limit of 1000, the 1000th included
                                                // row triggers a commit, a new transaction and a
                                                // counter reset to 0. Excluded records never advance
                                                // the counter.
                                                if (insertCounter >= SQLite_Database.MaximumInsertTransactionRows)
                                                {
                                                    oTransx.Commit();
                                                    oTransx.Dispose();
                                                    oTransx = conn.BeginTransaction();
                                                    insertCounter = 0;
                                                }
                                            }

                                            // Progress printing depends only on
                                            // s_iterationCountTotal. Below 1000 it prints at
                                            // multiples of 100 (0, 100, ..., 900), and from 1000
                                            // on it prints only at multiples of 1000.
                                            if (s_iterationCountTotal < 1000L && s_iterationCountTotal % 100L == 0L || s_iterationCountTotal >= 1000L && s_iterationCountTotal % 1000L == 0L)
                                                PrintAnalysisRunningTotals(false, s_iterationCountTotal);
                                            // Cancel analysis
                                            if (Globals.CancelAnalysis)
                                                return;

                                            recordFields = dbaseReader.GetNextRecord(m_GetDataRecordSize: false, m_FieldReplacementDict: null, m_isNewRecord: false);
                                        }
                                    }
                                }
                                finally
                                {
                                    // The finally block also runs when the loop returns early on
                                    // cancellation or throws. In those cases, rows inserted since
                                    // the last batch commit are committed, and on normal
                                    // completion the last partial batch is committed here.
                                    oTransx.Commit();
                                    oTransx.Dispose();
                                }
                            }
                        }

                        break;
                    }

                // The Access branch reads the isolates table through OleDb, with organism, QC and
                // screening filtering expressed in the SELECT's WHERE clause.
                case var case2 when case2 == (DataFileFormats.Access ?? ""):
                    {
                        var accessDataFields = new List<string>();  
                        // Fields are selected by the same rule as the dBASE branch: index 0 is
                        // skipped and only fields found in the file are kept, in array order.
                        for (int i = 1; i <= m1_AnalysisLabDataFields.Length - 1; ++i)
                        {    
                            if (m1_AnalysisLabDataFieldsOtherInfo[i].FieldFoundInFile)  
                                accessDataFields.Add(m1_AnalysisLabDataFields[i].dbName);
                        }

                        var accessFieldList = new List<string>(); 
                        for (int i = 0; i <= accessDataFields.Count - 1; ++i)
                        {
                            accessFieldList.Add($"@{i}");
                        }

                        var accessFieldListProcessed = string.Join(", ", accessDataFields.Select(f => $"[{f}]"));

                        // The base SELECT lists exactly the found fields. WHERE conditions are
                        // appended below only if any apply.
                        string querySql = $"SELECT {accessFieldListProcessed} FROM [{DatabaseHelper.IsolatesTableName}]";

                        var accessWhereConditionClause = new List<string>();
                        var accessOrgCodes = new List<string>();

                        if (m1_CurrentAnalysisOrg.Code != "ALL")
                        {
                            // The codes are not de-duplicated here. A repeated code only produces
                            // an extra "?" and an extra bound value, which does not change which
                            // rows match.
                            accessOrgCodes = (from o in theOrganismCodeString.Split(Conversions.ToChar("\t"))
                                              where !string.IsNullOrWhiteSpace(o)
                                              select o).ToList();

                            // Add alternative organism codes
                            var alternativeOrgs = new List<string>();
                            foreach (var orgCode in accessOrgCodes)
                            {
                                var orgReverseLookup = CodeLookup.OrganismReplacementReverseLookup(orgCode, Globals.s_allOrganismsTable);
                                if (orgReverseLookup != null)
                                    alternativeOrgs.AddRange(orgReverseLookup);
                            }

                            // Alternative codes are appended after the originals. The final order
                            // of accessOrgCodes is the order in which "?" placeholders appear and
                            // the order in which their values are bound later.
                            accessOrgCodes.AddRange(alternativeOrgs);

                            // One "?" is emitted per code. For example, three codes give
                            // "LCASE([Organism column]) IN (?, ?, ?)", and the column is
                            // lowercased before comparison.
                            accessWhereConditionClause.Add(
                                $"LCASE([{CommonFields.Microbiology.Organism}]) IN ({string.Join(", ", accessOrgCodes.Select(o => "?"))})"
                            );
                        }

                        // Exclude QC
                        if (Globals.Analysis.ExcludeQC)
                        {
                            // This condition must stay identical to the one used when binding
                            // values further down. Otherwise the SQL would contain placeholders
                            // with no bound value, or values would shift to the wrong positions.
                            if (s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                            {
                                // These are only placeholder names in the SQL. The values "99",
                                // "74" and "75" are bound to them later in the same order.
                                var specimenNumbersList = new List<string>
                                {
                                    "@ninetyNine",
                                    "@seventyFour",
                                    "@seventyFive"
                                };

                                // One placeholder is added for one specific laboratory code and
                                // country code combination, and the same test is repeated when
                                // values are bound.
                                if (Globals.Laboratory.LaboratoryCode == "NAR" && Globals.Laboratory.CountryCode == "USA")
                                    specimenNumbersList.Add("@x");

                                // A row passes this filter when the specimen type number is null,
                                // blank, or its trimmed, lowercased text is not in the excluded
                                // list.
                                accessWhereConditionClause.Add(
                                    $"([{CommonFields.Hidden.SpecimenTypeNumeric}] IS NULL OR TRIM([{CommonFields.Hidden.SpecimenTypeNumeric}]) = '' OR LCASE(TRIM([{CommonFields.Hidden.SpecimenTypeNumeric}])) NOT IN ({string.Join(", ", specimenNumbersList)}))"
                                );
                            }

                            if (s_labFieldsFieldNumber.Department > 0 &&
                                m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Department].FieldFoundInFile)
                            {
                                // This clause keeps rows whose department is null, blank, or
                                // anything other than "lab" after trimming and lowercasing. It is
                                // applied only when ExcludeQC is set and the department field
                                // exists in the file.
                                accessWhereConditionClause.Add(
                                    $"([{CommonFields.Location.Department}] IS NULL OR TRIM([{CommonFields.Location.Department}]) = '' OR LCASE(TRIM([{CommonFields.Location.Department}])) <> @lab)"
                                );
                            }
                        }

                        // The screening filter is independent of ExcludeQC and excludes the values
                        // "70", "71" and "72". It compares trimmed text without lowercasing.
                        if (Globals.Analysis.ExcludeScreening &&
                            s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                            m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                        {
                            accessWhereConditionClause.Add(
                                $"([{CommonFields.Hidden.SpecimenTypeNumeric}] IS NULL OR TRIM([{CommonFields.Hidden.SpecimenTypeNumeric}]) = '' OR TRIM([{CommonFields.Hidden.SpecimenTypeNumeric}]) NOT IN (@seventy, @seventyOne, @seventyTwo))"
                            );
                        }

                        // All conditions are combined with AND. For example, an organism filter
                        // plus the QC specimen filter gives "... WHERE LCASE(...) IN (?, ?) AND
                        // ([...] IS NULL OR ...)". With no conditions, the whole table is read.
                        if (accessWhereConditionClause.Count > 0)
                            querySql += $" WHERE {string.Join(" AND ", accessWhereConditionClause)}";

                        // Prepare INSERT INTO temp table
                        var accessSyntheticFields = new List<string>();
                        var accessSyntheticFieldsPlaceholders = new List<string>();

                        // These are the same optional age-group and hospital-day columns as in the
                        // dBASE branch, appended after the data fields with matching placeholders.
                        if (s_labFieldsFieldNumber.AgeGroup > 0)
                        {
                            accessSyntheticFields.Add(CommonFields.Origin.AgeGroup);
                            accessSyntheticFieldsPlaceholders.Add("@ageGroup");
                        }

                        if (s_labFieldsFieldNumber.HospitalDay > 0)
                        {
                            accessSyntheticFields.Add(CommonFields.Specimen.HospitalDay);
                            accessSyntheticFieldsPlaceholders.Add("@hospDay");
                        }

                        var insertFieldsList = string.Join(
                            ", ",
                            accessDataFields.Concat(accessSyntheticFields)
                                .Select(f => $"[{f}]")
                        );

                        var insertValuesList = string.Join(
                            ", ",
                            accessFieldList.Concat(accessSyntheticFieldsPlaceholders)
                        );

                        // The INSERT is built exactly as in the dBASE branch, so placeholder @i
                        // maps to accessDataFields[i].
                        var insertSql = $"INSERT INTO [{StudyDataTable}] ({insertFieldsList}) VALUES ({insertValuesList})";

                        // ===============================
                        // EXECUTE QUERY ON MAIN DATABASE
                        // ===============================
                        using (var mainConn = new OleDbConnection(DatabaseHelper.GetConnectionString(s_currentAnalysisFilename.FullPath)))
                        {
                            // The source file is opened with a connection string from
                            // DatabaseHelper. The temporary SQLite database is opened separately,
                            // further down.
                            mainConn.Open();

                            using (var cmd = new OleDbCommand(querySql, mainConn))
                            {
                                // OleDb binds parameters by position, not by name. Values must
                                // therefore be added in the order their placeholders appear in
                                // querySql: organism codes, then QC specimen values, the
                                // department value, and finally the screening values.
                                if (m1_CurrentAnalysisOrg.Code != "ALL")
                                {
                                    foreach (var orgCode in accessOrgCodes)
                                        cmd.Parameters.AddWithValue("?", orgCode);
                                }

                                if (Globals.Analysis.ExcludeQC)
                                {
                                    if (s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                        m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                                    {
                                        // These values bind, by position, to the placeholders
                                        // added to the specimen clause above.
                                        cmd.Parameters.AddWithValue("@ninetyNine", "99");
                                        cmd.Parameters.AddWithValue("@seventyFour", "74");
                                        cmd.Parameters.AddWithValue("@seventyFive", "75");
                                        if (Globals.Laboratory.LaboratoryCode == "NAR" && Globals.Laboratory.CountryCode == "USA")
                                            cmd.Parameters.AddWithValue("@x", "x");
                                    }

                                    if (s_labFieldsFieldNumber.Department > 0 &&
                                        m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Department].FieldFoundInFile)
                                    {
                                        // The department placeholder's value. It comes after the
                                        // specimen values because the department clause is
                                        // appended after the specimen clause.
                                        cmd.Parameters.AddWithValue("@lab", "lab");
                                    }
                                }

                                if (Globals.Analysis.ExcludeScreening &&
                                    s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                    m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                                {
                                    // The screening values are added last, matching the position
                                    // of the screening clause at the end of the WHERE clause.
                                    cmd.Parameters.AddWithValue("@seventy", "70");
                                    cmd.Parameters.AddWithValue("@seventyOne", "71");
                                    cmd.Parameters.AddWithValue("@seventyTwo", "72");
                                }

                                using (var reader = cmd.ExecuteReader())
                                {
                                    // The temporary database is opened only when the query
                                    // returned rows. With no rows, nothing is inserted and no
                                    // transaction is started.
                                    if (reader.HasRows)
                                    {
                                        // ===============================
                                        // INSERT INTO TEMP DATABASE
                                        // ===============================
                                        using (var tempConn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite)))
                                        {
                                            tempConn.Open();
                                            // This transaction is replaced after each full batch
                                            // inside the loop, so the finally block commits the
                                            // one currently open.
                                            SQLiteTransaction transx = tempConn.BeginTransaction();

                                            try
                                            {
                                                // Parameters are created without values, in the same
                                                // order as the INSERT's VALUES list, and the command
                                                // is prepared once for reuse on every row.
                                                using (var insertCmd = new SQLiteCommand(insertSql, tempConn))
                                                {
                                                    // Add parameters once
                                                    for (int i = 0; i < accessFieldList.Count; i++)
                                                        insertCmd.Parameters.Add(new SQLiteParameter(accessFieldList[i]));
                                                    foreach (var field in accessSyntheticFieldsPlaceholders)
                                                        insertCmd.Parameters.Add(new SQLiteParameter(field));

                                                    insertCmd.Prepare();

                                                    int insertCounter = 0;
                                                    // Each source row is offered to
                                                    // IncludeRecordInAnalysis with the data reader and a
                                                    // null dictionary. Only accepted rows are inserted
                                                    // and counted towards the batch.
                                                    while (reader.Read())
                                                    {
                                                        if (IncludeRecordInAnalysis(ref thisFileCountStudiedOrgs, ref numOfPatientSelection, recordFlags, reader, null))
                                                        {
                                                            AddRecordToAnalysisTempFile(reader, insertCmd);
                                                            insertCounter++;

                                                            // The batch commit works as in the dBASE branch:
                                                            // after MaximumInsertTransactionRows included rows,
                                                            // commit, start a new transaction and reset the
                                                            // counter.
                                                            if (insertCounter >= SQLite_Database.MaximumInsertTransactionRows)
                                                            {
                                                                transx.Commit();
                                                                transx.Dispose();
                                                                transx = tempConn.BeginTransaction();
                                                                insertCounter = 0;
                                                            }
                                                        }

                                                        // This uses the same progress schedule as the dBASE
                                                        // loop: every 100 below 1000, then every 1000.
                                                        if (s_iterationCountTotal < 1000L && s_iterationCountTotal % 100L == 0L ||
                                                            s_iterationCountTotal >= 1000L && s_iterationCountTotal % 1000L == 0L)
                                                            PrintAnalysisRunningTotals(false, s_iterationCountTotal);

                                                        if (Globals.CancelAnalysis)
                                                            return;
                                                    }
                                                }
                                            }
                                            finally
                                            {
                                                // This commits rows inserted since the last batch,
                                                // including when the loop returns on cancellation or
                                                // throws.
                                                if (transx != null)
                                                {
                                                    transx.Commit();
                                                    transx.Dispose();
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        break;
                    }

                // The SQLite branch mirrors the Access branch, but reads the source through a
                // SQLiteConnection and binds WHERE parameters by name instead of by position.
                case var case3 when case3 == (DataFileFormats.SQLite ?? ""):
                    {
                        var sqliteDataFields = new List<string>();

                        for (int i = 1; i <= m1_AnalysisLabDataFields.Length - 1; ++i)
                        {
                            if (m1_AnalysisLabDataFieldsOtherInfo[i].FieldFoundInFile)
                                sqliteDataFields.Add(m1_AnalysisLabDataFields[i].dbName);
                        }

                        var sqliteFieldList = new List<string>();

                        for (int i = 0; i <= sqliteDataFields.Count - 1; ++i)
                        {
                            sqliteFieldList.Add($"@{i}");
                        }

                        var fieldNames = string.Join(", ",
                            sqliteDataFields.Select(f => $"[{f}]"));

                        // Base query
                        string querySql = $"SELECT {fieldNames} FROM [{DatabaseHelper.IsolatesTableName}]";

                        var sqliteWhereClause = new List<string>();
                        var sqliteOrgCodes = new List<string>();

                        if (m1_CurrentAnalysisOrg.Code != "ALL")
                        {
                            // Here the split codes are de-duplicated immediately. Each code later
                            // becomes a parameter name, so duplicates would repeat a name.
                            sqliteOrgCodes = (from o in theOrganismCodeString.Split(Conversions.ToChar("\t"))
                                              where !string.IsNullOrWhiteSpace(o)
                                              select o).Distinct().ToList();

                            var sqliteAlternativeOrgs = new List<string>();

                            foreach (var orgCode in sqliteOrgCodes)
                            {
                                var orgReverseLookup = CodeLookup.OrganismReplacementReverseLookup(orgCode, Globals.s_allOrganismsTable);
                                if (orgReverseLookup != null)
                                    sqliteAlternativeOrgs.AddRange(orgReverseLookup);
                            }

                            sqliteOrgCodes.AddRange(sqliteAlternativeOrgs);

                            // The list is de-duplicated again after the alternatives are added, so
                            // each code, and therefore each derived parameter name, appears only
                            // once.
                            sqliteOrgCodes = sqliteOrgCodes.Distinct().ToList();

                            // Parameter names are derived from the organism codes
                            var orgParams = sqliteOrgCodes.Select(o => $"@{o.Replace("-", "_negative").Replace("+", "_positive").Trim()}").ToList();

                            // The organism column is lowercased with LOWER, the SQLite counterpart
                            // of the LCASE used in the Access branch.
                            sqliteWhereClause.Add(
                                $"LOWER([{CommonFields.Microbiology.Organism}]) IN ({string.Join(", ", orgParams)})"
                            );
                        }

                        // Exclude QC
                        if (Globals.Analysis.ExcludeQC)
                        {
                            if (s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                            {
                                var specimenNumbersList = new List<string>
                                {
                                    "@ninetyNine",
                                    "@seventyFour",
                                    "@seventyFive"
                                };

                                if (Globals.Laboratory.LaboratoryCode == "NAR" && Globals.Laboratory.CountryCode == "USA")
                                    specimenNumbersList.Add("@x");

                                // This is the same specimen-type rule as in the Access branch: a
                                // row passes when the value is null, blank, or its trimmed,
                                // lowercased text is not an excluded value.
                                sqliteWhereClause.Add(
                                    $"([{CommonFields.Hidden.SpecimenTypeNumeric}] IS NULL OR TRIM([{CommonFields.Hidden.SpecimenTypeNumeric}]) = '' OR LOWER(TRIM([{CommonFields.Hidden.SpecimenTypeNumeric}])) NOT IN ({string.Join(", ", specimenNumbersList)}))"
                                );
                            }

                            if (s_labFieldsFieldNumber.Department > 0 &&
                                m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Department].FieldFoundInFile)
                            {
                                // This keeps rows whose department is null, blank, or not "lab"
                                // after trimming and lowercasing.
                                sqliteWhereClause.Add(
                                    $"([{CommonFields.Location.Department}] IS NULL OR TRIM([{CommonFields.Location.Department}]) = '' OR LOWER(TRIM([{CommonFields.Location.Department}])) <> @lab)"
                                );
                            }
                        }

                        // Exclude screening
                        if (Globals.Analysis.ExcludeScreening &&
                            s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                            m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                        {
                            // The screening clause compares trimmed text against "70", "71" and
                            // "72" without lowercasing.
                            sqliteWhereClause.Add(
                                $"([{CommonFields.Hidden.SpecimenTypeNumeric}] IS NULL OR TRIM([{CommonFields.Hidden.SpecimenTypeNumeric}]) = '' OR TRIM([{CommonFields.Hidden.SpecimenTypeNumeric}]) NOT IN (@seventy, @seventyOne, @seventyTwo))"
                            );
                        }

                        // The conditions are joined with AND. With no conditions, the SELECT reads
                        // every row of the isolates table.
                        if (sqliteWhereClause.Count > 0)
                            querySql += $" WHERE {string.Join(" AND ", sqliteWhereClause)}";

                        // ===============================
                        // Prepare INSERT INTO temp table
                        // ===============================
                        var sqliteSyntheticFields = new List<string>();
                        var sqliteSyntheticFieldsPlaceholders = new List<string>();

                        // These are the same optional synthetic columns as the other branches,
                        // appended after the data fields so placeholder order matches column
                        // order.
                        if (s_labFieldsFieldNumber.AgeGroup > 0)
                        {
                            sqliteSyntheticFields.Add(CommonFields.Origin.AgeGroup);
                            sqliteSyntheticFieldsPlaceholders.Add("@ageGroup");
                        }

                        if (s_labFieldsFieldNumber.HospitalDay > 0)
                        {
                            sqliteSyntheticFields.Add(CommonFields.Specimen.HospitalDay);
                            sqliteSyntheticFieldsPlaceholders.Add("@hospDay");
                        }

                        var insertFieldsList = string.Join(
                            ", ",
                            sqliteDataFields.Concat(sqliteSyntheticFields)
                                .Select(f => $"[{f}]")
                        );

                        var insertValuesList = string.Join(
                            ", ",
                            sqliteFieldList.Concat(sqliteSyntheticFieldsPlaceholders)
                        );

                        var insertSql = $"INSERT INTO [{StudyDataTable}] ({insertFieldsList}) VALUES ({insertValuesList})";

                        // ===============================
                        // EXECUTE QUERY ON LOCAL SQLITE DATABASE
                        // ===============================
                        using (var mainConn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(s_currentAnalysisFilename.FullPath)))
                        {
                            // The source SQLite file is opened with the same connection-string
                            // helper used for the temporary database, but with the analysis file's
                            // path.
                            mainConn.Open();

                            using (var cmd = new SQLiteCommand(querySql, mainConn))
                            {
                                if (m1_CurrentAnalysisOrg.Code != "ALL")
                                {
                                    // Each value is bound under a name rebuilt with the same
                                    // replace-and-trim expression used in the WHERE clause.
                                    // Because binding is by name here, the order in which
                                    // parameters are added does not matter.
                                    foreach (var orgCode in sqliteOrgCodes)
                                        cmd.Parameters.AddWithValue($"@{orgCode.Replace("-", "_negative").Replace("+", "_positive").Trim()}", orgCode);
                                }

                                if (Globals.Analysis.ExcludeQC)
                                {
                                    if (s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                        m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                                    {
                                        // These values fill the named placeholders in the specimen
                                        // clause. They are added only under the same conditions
                                        // that created that clause.
                                        cmd.Parameters.AddWithValue("@ninetyNine", "99");
                                        cmd.Parameters.AddWithValue("@seventyFour", "74");
                                        cmd.Parameters.AddWithValue("@seventyFive", "75");
                                        if (Globals.Laboratory.LaboratoryCode == "NAR" && Globals.Laboratory.CountryCode == "USA")
                                            cmd.Parameters.AddWithValue("@x", "x");
                                    }

                                    if (s_labFieldsFieldNumber.Department > 0 &&
                                        m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Department].FieldFoundInFile)
                                    {
                                        cmd.Parameters.AddWithValue("@lab", "lab");
                                    }
                                }

                                if (Globals.Analysis.ExcludeScreening &&
                                    s_labFieldsFieldNumber.SpecimenTypeNumber > 0 &&
                                    m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                                {
                                    // The screening values are bound only under the same
                                    // conditions that added the screening clause, so every
                                    // placeholder has a value.
                                    cmd.Parameters.AddWithValue("@seventy", "70");
                                    cmd.Parameters.AddWithValue("@seventyOne", "71");
                                    cmd.Parameters.AddWithValue("@seventyTwo", "72");
                                }

                                using (var reader = cmd.ExecuteReader())
                                {
                                    // The temporary database is opened only when the query
                                    // returned at least one row.
                                    if (reader.HasRows)
                                    {
                                        // ===============================
                                        // INSERT INTO TEMP DATABASE
                                        // ===============================
                                        using (var tempConn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite)))
                                        {
                                            tempConn.Open();
                                            // This transaction is reassigned after each full
                                            // batch, so the finally block commits the one
                                            // currently open.
                                            SQLiteTransaction transx = tempConn.BeginTransaction();

                                            try
                                            {
                                                // As in the other branches, parameters are created
                                                // once, in VALUES order, and the statement is
                                                // prepared for reuse on every row.
                                                using (var insertCmd = new SQLiteCommand(insertSql, tempConn))
                                                {
                                                    // Add parameters once
                                                    for (int i = 0; i < sqliteFieldList.Count; i++)
                                                        insertCmd.Parameters.Add(new SQLiteParameter(sqliteFieldList[i]));
                                                    foreach (var field in sqliteSyntheticFieldsPlaceholders)
                                                        insertCmd.Parameters.Add(new SQLiteParameter(field));

                                                    insertCmd.Prepare();

                                                    int insertCounter = 0;
                                                    // Each row goes through IncludeRecordInAnalysis with
                                                    // the reader. Accepted rows are inserted and counted
                                                    // towards the current batch.
                                                    while (reader.Read())
                                                    {
                                                        if (IncludeRecordInAnalysis(ref thisFileCountStudiedOrgs, ref numOfPatientSelection, recordFlags, reader, null))
                                                        {
                                                            AddRecordToAnalysisTempFile(reader, insertCmd);
                                                            insertCounter++;

                                                            // Once MaximumInsertTransactionRows included rows
                                                            // are pending, they are committed, a new transaction
                                                            // is started and the counter is reset to 0.
                                                            if (insertCounter >= SQLite_Database.MaximumInsertTransactionRows)
                                                            {
                                                                transx.Commit();
                                                                transx.Dispose();
                                                                transx = tempConn.BeginTransaction();
                                                                insertCounter = 0;
                                                            }
                                                        }

                                                        if (s_iterationCountTotal < 1000L && s_iterationCountTotal % 100L == 0L ||
                                                            s_iterationCountTotal >= 1000L && s_iterationCountTotal % 1000L == 0L)
                                                            PrintAnalysisRunningTotals(false, s_iterationCountTotal);

                                                        if (Globals.CancelAnalysis)
                                                            return;
                                                    }
                                                }
                                            }
                                            finally
                                            {
                                                // This commits the last partial batch on normal
                                                // completion, on an early return after cancellation,
                                                // or when an exception leaves the loop.
                                                transx.Commit();
                                                transx.Dispose();
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        break;
                    }
            }
        }
    }
}
