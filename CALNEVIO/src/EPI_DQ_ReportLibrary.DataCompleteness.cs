/*
 * Measures how completely a fixed set of key fields is filled and how often their values match the
 * accepted code lists, reading isolate records from SQLite, Access or dBASE files. It writes the
 * results as comma-delimited tables in the temporary folder, and the Word report then loads those
 * tables. The completeness counts are pooled over all input files.
 * DataCompletenessAndValiditySubsection must produce the metrics file before it inserts the table
 * built from it. The other methods read analysis tables already in the temporary folder. They
 * count laboratories, cut a laboratory-by-specimen-year table down to a compact layout with totals
 * folded into its last column, and write one-line ratios that compare a total in column 17 of two
 * summary files.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        /// <summary>
        /// Counts, for each required field, the records in which it is filled, and for fields that
        /// have a code list, the filled values found in that list. It then writes one CSV with a
        /// Total row followed by one row per field. Every percentage uses the record count pooled
        /// over all files as its denominator. A field missing from some file counts as unfilled for
        /// every record in that file.
        /// </summary>
        private static void GenerateDataCompletenessMetrics(List<string> inputFileList)
        {
            // These fields decide both which columns are read and which rows the output has. Rows
            // are later sorted by these names, so the order here does not affect the output.
            var requiredFields = new List<string>(){
                    CommonFields.Origin.PatientID,
                    CommonFields.Origin.Age,
                    CommonFields.Origin.Sex,
                    CommonFields.Location.Ward,
                    CommonFields.Location.WardType,
                    CommonFields.Specimen.SpecimenDate,
                    CommonFields.Hidden.SpecimenTypeNumeric,
                    CommonFields.Microbiology.Organism};

            // This is pooled across all input files and is never reset per file.
            long totalRecords = 0;
            var fileCompleteness = new Dictionary<string, long>();
            var fileStandardCode = new Dictionary<string, long>();

            // Maps each code-checked field to its set of accepted codes. Each set ignores case, so
            // "m" and "M" both match a listed code. Only these four fields get a standard-code
            // column; the other required fields are left blank there.
            var standardCodesFields = new Dictionary<string, HashSet<string>>();
            var codes = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            // The first entry of each default list is left out of the accepted set. The same
            // Skip(1) is applied to the specimen list below.
            foreach (var code in SexCategories.DefaultList(Globals.s_applicationCodePath).Skip(1))
            {
                codes.Add(code.Code);
            }
            standardCodesFields.Add(CommonFields.Origin.Sex, codes);
            codes = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            foreach (var code in LocationTypes.DefaultList(Globals.s_applicationCodePath).Skip(1))
            {
                codes.Add(code.Code);
            }
            standardCodesFields.Add(CommonFields.Location.WardType, codes);
            codes = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            foreach (var code in Globals.s_specimens.Skip(1).Select(s => s.SpecimenTypeNumber))
            {
                codes.Add(code);
            }
            standardCodesFields.Add(CommonFields.Hidden.SpecimenTypeNumeric, codes);
            codes = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            // Every row of the organisms table is added, with no row skipped. A null ORG value
            // goes through NullSafeString like any other value.
            foreach (DataRow codeRow in Globals.s_currentOrganismsTable.Rows)
            {
                codes.Add(DatabaseHelper.NullSafeString(codeRow["ORG"]));
            }
            standardCodesFields.Add(CommonFields.Microbiology.Organism, codes);

            // Seeding every key with zero lets the loops below use += without a missing-key error.
            // It also means a field found in no file still gets a row, showing 0%.
            foreach (var field in requiredFields)
            {
                fileCompleteness.Add(field, 0);
            }
            // Only the four code-checked fields are seeded here. The later ContainsKey test
            // therefore decides whether a field gets a standard-code percentage.
            foreach (var field in standardCodesFields.Keys)
            {
                fileStandardCode.Add(field, 0);
            }

            foreach (var filePath in inputFileList)
            {
                // The SQLite, Access and dBASE branches apply the same counting rules, differing
                // only in how rows are read. Any change to the rules has to be made in all three
                // branches to keep the results consistent across formats.
                if (filePath.IsSQLite())
                {
                    using SQLiteConnection con = new(SQLite_Database.GetSQLiteConnectionString(filePath, false));
                    con.Open();

                    var columnNames = SQLite_Database.GetTableSchema(con, DatabaseHelper.IsolatesTableName, false);
                    // Intersect keeps only the required fields that this file actually has, in the
                    // order of requiredFields. Columns the file lacks are never selected, so they
                    // add nothing to the counts.
                    var inputColumns = requiredFields.Intersect(columnNames.Select(f => f.Key)).ToList();
                    // Each column name and the table name are wrapped in square brackets, so names
                    // that contain spaces or reserved words still parse.
                    var fieldSelection = string.Format("SELECT {0} FROM [{1}]", string.Join(", ", inputColumns.Select(f => string.Format("[{0}]", f))), DatabaseHelper.IsolatesTableName);

                    using SQLiteCommand cmd = new(fieldSelection, con);
                    using SQLiteDataReader sqliteReader = cmd.ExecuteReader();
                    while (sqliteReader.Read())
                    {
                        totalRecords++;
                        foreach (var field in inputColumns)
                        {
                            // The specimen date counts as filled when it parses to a real date.
                            // NullSafeDate returns DateTime.MinValue when it cannot, so that value
                            // means unfilled. Dates are never checked against a code list.
                            if ((field ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                            {
                                DateTime testDate = DatabaseHelper.NullSafeDate(sqliteReader[field]);
                                if (testDate != DateTime.MinValue)
                                {
                                    fileCompleteness[field] += 1;
                                }
                            }
                            else
                            {
                                // Values are trimmed, and blank or whitespace-only values count as
                                // unfilled. Only filled values are then tested against the code
                                // set. As a result, the standard-code percentage is a share of all
                                // records, not of filled ones.
                                string testValue = DatabaseHelper.NullSafeString(sqliteReader[field]).Trim();
                                if (!string.IsNullOrWhiteSpace(testValue))
                                {
                                    fileCompleteness[field] += 1;
                                    if (standardCodesFields.ContainsKey(field) && standardCodesFields[field].Contains(testValue))
                                    {
                                        fileStandardCode[field] += 1;
                                    }
                                }
                            }
                        }
                    }
                }
                else if (filePath.IsAccess())
                {
                    using OleDbConnection con = new(DatabaseHelper.GetConnectionString(filePath, false));
                    con.Open();

                    // This branch reads Access files. The schema comes from the Access helper, but
                    // the column filtering and the query are built the same way as for SQLite.
                    var columnNames = TorroTec.DataManipulation.AccessManipulationLibrary.GetTableSchema(con, DatabaseHelper.IsolatesTableName);
                    var inputColumns = requiredFields.Intersect(columnNames.Select(f => f.Key)).ToList();
                    var fieldSelection = string.Format("SELECT {0} FROM [{1}]", string.Join(", ", inputColumns.Select(f => string.Format("[{0}]", f))), DatabaseHelper.IsolatesTableName);

                    using OleDbCommand cmd = new(fieldSelection, con);
                    using OleDbDataReader oleReader = cmd.ExecuteReader();
                    while (oleReader.Read())
                    {
                        totalRecords++;
                        foreach (var field in inputColumns)
                        {
                            // Same date rule as the SQLite branch: MinValue from NullSafeDate
                            // means unfilled.
                            if ((field ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                            {
                                DateTime testDate = DatabaseHelper.NullSafeDate(oleReader[field]);
                                if (testDate != DateTime.MinValue)
                                {
                                    fileCompleteness[field] += 1;
                                }
                            }
                            else
                            {
                                // Same trimming and code-set rules as the SQLite branch.
                                string testValue = DatabaseHelper.NullSafeString(oleReader[field]).Trim();
                                if (!string.IsNullOrWhiteSpace(testValue))
                                {
                                    fileCompleteness[field] += 1;
                                    if (standardCodesFields.ContainsKey(field) && standardCodesFields[field].Contains(testValue))
                                    {
                                        fileStandardCode[field] += 1;
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // GetSchema fills these through ref parameters. This method does not use them
                    // afterwards.
                    int recordCount = 0;
                    ushort recordLength = 0;
                    // The dBASE schema is converted to the same key-based form as the other
                    // formats, so the same Intersect can select the columns.
                    var columnNames = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(TorroTec.dBASE_Library.GetSchema(filePath, ref recordCount, ref recordLength));
                    var inputColumns = requiredFields.Intersect(columnNames.Select(f => f.Key)).ToList();

                    // The text encoding comes from the laboratory's country code through
                    // WindowsSystemDefaultOemEncoding. This affects how text values decode before
                    // they are compared with the code sets.
                    using var dbaseReader = new TorroTec.dBASE_Library.Reader(filePath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode), null, false, false, null);

                    // GetNextRecord returning null ends the loop. The next record is fetched again
                    // at the bottom of each pass.
                    var dbaseRecord = dbaseReader.GetNextRecord(false, null, false);
                    while (dbaseRecord is not null)
                    {
                        totalRecords++;
                        foreach (var field in inputColumns)
                        {
                            // Same date rule as the other branches.
                            if ((field ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                            {
                                DateTime testDate = DatabaseHelper.NullSafeDate(dbaseRecord[field]);
                                if (testDate != DateTime.MinValue)
                                {
                                    fileCompleteness[field] += 1;
                                }
                            }
                            else
                            {
                                // Same trimming and code-set rules as the other branches.
                                string testValue = DatabaseHelper.NullSafeString(dbaseRecord[field]).Trim();
                                if (!string.IsNullOrWhiteSpace(testValue))
                                {
                                    fileCompleteness[field] += 1;
                                    if (standardCodesFields.ContainsKey(field) && standardCodesFields[field].Contains(testValue))
                                    {
                                        fileStandardCode[field] += 1;
                                    }
                                }
                            }
                        }

                        dbaseRecord = dbaseReader.GetNextRecord(false, null, false);
                    }
                }
            }

            // When no file yields any record, no metrics file is written at all. This check also
            // prevents the divisions below from dividing by zero.
            if (totalRecords > 0)
            {
                var headerLineData = new List<string>(3)
                {
                    TorroTec.TorroTec_Resources.Resources.DataField,
                    TorroTec.TorroTec_Resources.Resources.PercentCompleted,
                    TorroTec.TorroTec_Resources.Resources.PercentUseOfStandardCodes
                };

                // The overall figure is filled cells divided by the cells expected. Example: 8
                // fields over 100 records with 600 filled cells gives 600 / 800 = 75%. The
                // standard-code total uses only the 4 code-checked fields in its denominator.
                var totalCompletenessPercent = (double)fileCompleteness.Sum(c => c.Value) / (fileCompleteness.Keys.Count * totalRecords);
                var totalStandardCodePercent = (double)fileStandardCode.Sum(i => i.Value) / (fileStandardCode.Keys.Count * totalRecords);

                // The file name is appended directly to TemporaryFilesPath, with no separator
                // added.
                using var metricsWriter = new StreamWriter(string.Format("{0}{1}", Globals.TemporaryFilesPath, FilteredOutputFiles.DataCompleteness.FileName));

                // Write header line containing column names
                metricsWriter.WriteLine(headerLineData.ToLine(",", false));

                // The Total row always comes right after the header, ahead of the per-field rows.
                metricsWriter.WriteLine(new string[] {
                            TorroTec.TorroTec_Resources.Resources.Total,
                            String.Format("{0:P0}", totalCompletenessPercent),
                            String.Format("{0:P0}", totalStandardCodePercent)}.ToLine(",", false));

                // Rows are sorted by the database field name, not by the translated description
                // that is shown.
                foreach (var includedField in requiredFields.OrderBy(f => f))
                {
                    var fieldDescription = includedField;
                    // The field is shown by its translated description when it appears in the lab
                    // data field list, with the first entry skipped. Otherwise the raw field name
                    // is kept.
                    if (Globals.s_labDataFields.Skip(1).Any(f => (f.dbName ?? "") == (includedField ?? "")))
                    {
                        fieldDescription = TorroTec.DynamicTranslator.DataField(Globals.s_labDataFields.Skip(1).First(f => (f.dbName ?? "") == (includedField ?? "")).Description);
                    }

                    // Fields with no code set keep an empty cell, so every row still has three
                    // columns.
                    var standardCodeValue = string.Empty;
                    if (fileStandardCode.ContainsKey(includedField))
                    {
                        // P0 rounds to a whole percent. Example: 378 of 500 records is 0.756 and
                        // shows as 76%.
                        standardCodeValue = string.Format("{0:P0}", ((double)fileStandardCode[includedField] / totalRecords));
                    }

                    var lineData = new List<string>(3)
                    {
                        fieldDescription,
                        String.Format("{0:P0}", ((double)fileCompleteness[includedField] / totalRecords)),
                        standardCodeValue
                    };

                    metricsWriter.WriteLine(lineData.ToLine(",", false));
                }
            }
        }

        /// <summary>
        /// Copies the non-empty header cells from variableColumnsStartingIndex onward into
        /// outputHeader and records each one's index in variableColumnsToInclude. Both lists are
        /// appended to, not cleared. The first column in range keeps its text as is. After that,
        /// "m" and "f" (any case) become the Male and Female resource strings, and any other value
        /// is copied unchanged. Example: headers ["Lab","m","","F"] with start 0 give indexes
        /// [0,1,3] and headers ["Lab",Male,Female].
        /// </summary>
        private static void TranslateSexColumnNames(string[] header, int variableColumnsStartingIndex, List<int> variableColumnsToInclude, List<string> outputHeader)
        {
            for (int v = variableColumnsStartingIndex; v <= header.Length - 1; v++)
            {
                if (!string.IsNullOrEmpty(header[v]))
                {
                    variableColumnsToInclude.Add(v);
                    if (v == variableColumnsStartingIndex)
                    {
                        outputHeader.Add(header[v]);
                    }
                    else
                    {
                        string variable = header[v];
                        switch ((variable ?? "").ToLowerInvariant())
                        {
                            case "m":
                                {
                                    outputHeader.Add(TorroTec.TorroTec_Resources.Resources.Male);
                                    break;
                                }
                            case "f":
                                {
                                    outputHeader.Add(TorroTec.TorroTec_Resources.Resources.Female);
                                    break;
                                }
                            default:
                                {
                                    outputHeader.Add(variable);
                                    break;
                                }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add data completeness subsection to any report
        /// </summary>
        /// <param name="sectionNumberDisplayText"> the section number to start text with, allows for variability across reports</param>
        protected static void DataCompletenessAndValiditySubsection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc, string sectionNumberDisplayText, List<string> inputFileList)
        {
            // The heading, then the explanation paragraph, then the table, make up the fixed
            // layout of this subsection.
            WordReportLibrary.AddParagraph(wordDoc,
                string.Format("{0} {1}", sectionNumberDisplayText, TorroTec.TorroTec_Resources.Resources.CompletenessAndValidityOfDataEntry),
                "Heading2");

            WordReportLibrary.AddParagraph(wordDoc,
                "The below table presents statistics for the completeness of data entry for some high priority data fields.  The table also presents statistics for the use of valid CALNEVIO codes.  CALNEVIO users are not required to use CALNEVIO codes, but it is recommended to facilitate data sharing and standardized public health reporting.",
                "Normal");

            // The metrics file must be generated before AddTableFromFile reads it. If there were
            // no records, no file is written by this call.
            GenerateDataCompletenessMetrics(inputFileList);
            WordReportLibrary.AddTableFromFile(wordDoc,
                Tables.DataCompleteness,
                "Data entry completeness and quality metrics",
                true, true, true, true, false, false);
        }

        /// <summary>
        /// Returns the number of data lines in the laboratory-by-specimen-year table, meaning every
        /// line after the header. It returns 0 when the file does not exist.
        /// </summary>
        protected static int GetLaboratoryCount()
        {
            var analysisTablePath = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.LaboratoryBySpecimenYear.FileName;

            var laboratoryCount = 0;
            if (File.Exists(analysisTablePath))
            {
                using var labSpecimenReader = new StreamReader(analysisTablePath);
                //Skip header line
                labSpecimenReader.ReadLine();
                while (!labSpecimenReader.EndOfStream)
                {
                    laboratoryCount++;
                    labSpecimenReader.ReadLine();
                }
            }
            return laboratoryCount;
        }

        /// <summary>
        /// Reads the laboratory-by-specimen-year table and keeps four descriptive columns (4, 9 or
        /// 9 with 10, 11 and 13) plus every column from 14 onward. It then drops count columns with
        /// small totals and merges older year columns, adding their counts into the last column.
        /// The result is written as the top-five-labs CSV. Nothing is written when the source file
        /// is missing.
        /// </summary>
        protected static void GenerateTopFiveLabsBySpecimenYearTable(bool multipleLaboratories)
        {
            var analysisTablePath = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.LaboratoryBySpecimenYear.FileName;
            if (File.Exists(analysisTablePath))
            {
                var columnNames = Array.Empty<string>();
                var isolateListTable = new List<string[]>();

                using (var labSpecimenReader = new StreamReader(analysisTablePath))
                {
                    int temp = 0;
                    // The first line supplies the column names. Every later line becomes one row
                    // array.
                    TorroTec.Misc.ParseDelimitedLine(labSpecimenReader.ReadLine(), ",", true, ref temp, ref columnNames, 0, false);
                    while (!labSpecimenReader.EndOfStream)
                    {
                        var testArray = Array.Empty<string>();
                        int temp2 = 0;
                        TorroTec.Misc.ParseDelimitedLine(labSpecimenReader.ReadLine(), ",", true, ref temp2, ref testArray, 0, false);
                        isolateListTable.Add(testArray);
                    }
                }

                // This is the number of columns from index 14 to the end. The loop below therefore
                // copies header columns 14 through Length-1.
                var spectimenEndIndex = columnNames.Length - 14;

                // Create header row
                var outputHeader = new List<string>();
                // With several laboratories, column 9's header is joined with column 10's header.
                // Each row then shows column 9's value followed by column 10's value in brackets
                // as a percentage.
                if (multipleLaboratories)
                {
                    outputHeader.AddRange(new string[]{
                        columnNames[4],
                        $"{columnNames[9]} {columnNames[10]}",
                        columnNames[11],
                        columnNames[13]});
                }
                else
                {
                    outputHeader.AddRange(new string[]{
                        columnNames[4],
                        columnNames[9],
                        columnNames[11],
                        columnNames[13]});
                }
                for (int s = 14; s <= spectimenEndIndex + 14 - 1; s++)
                {
                    outputHeader.Add(columnNames[s]);
                }

                var outputList = new List<List<string>>();
                for (int i = 0; i <= isolateListTable.Count - 1; i++)
                {
                    var inputArray = isolateListTable[i];
                    var outputRecord = new List<string>();
                    if (multipleLaboratories)
                    {
                        outputRecord.AddRange(new string[]{
                        inputArray[4],
                        $"{WordReportLibrary.FormatWordTableValue(inputArray[9], false, false)} ({inputArray[10]}%)",
                        inputArray[11],
                        inputArray[13]});
                    }
                    else
                    {
                        outputRecord.AddRange(new string[]{
                        inputArray[4],
                        inputArray[9],
                        inputArray[11],
                        inputArray[13]});
                    }
                    // The row cells from 14 onward line up with the header columns copied from 14
                    // onward.
                    outputRecord.AddRange(inputArray.Skip(14));

                    outputList.Add(outputRecord);
                }

                List<long> outputListColumnTotals = new();

                // Totals are taken for output columns 5 through Count-2. The first count column
                // (index 4) and the last column are never totals candidates, so neither can be
                // trimmed. Position i in the totals list stands for output column 5+i.
                int columnStartIndex = 5;
                var columnCount = outputHeader.Count - 1 - 1;
                for (int v = columnStartIndex; v <= columnCount; v++)
                {
                    int tempIndex = v;
                    outputListColumnTotals.Add(outputList.Select(r =>
                    {
                        string testValue = r[tempIndex];
                        if (string.IsNullOrEmpty(testValue))
                        {
                            return 0;
                        }
                        // An empty cell counts as 0. A value that is not a whole number makes
                        // long.Parse throw.
                        return long.Parse(testValue);
                    }).Sum());
                }

                // Each returned index is relative to the totals list. It is offset by
                // columnStartIndex below to find the real column.
                var removeColumnIndexes = WordReportLibrary.TrimColumns(outputListColumnTotals, 0.1);

                // Columns are removed one at a time in the order TrimColumns returns them. Each
                // later index therefore applies to the already shortened list. The header and
                // every row are handled the same way, so they stay aligned.
                foreach (var removeIndex in removeColumnIndexes)
                {
                    int removeHeaderIndex = columnStartIndex + removeIndex;
                    outputHeader.RemoveAt(removeHeaderIndex);
                }
                for (int r = 0; r <= outputList.Count - 1; r++)
                {
                    long trimmedCasesTotal = 0;

                    foreach (var removeIndex in removeColumnIndexes)
                    {
                        int removeOutputListItemIndex = columnStartIndex + removeIndex;
                        var cellValue = outputList[r][removeOutputListItemIndex];
                        if (!String.IsNullOrEmpty(cellValue))
                        {
                            trimmedCasesTotal += long.Parse(cellValue);
                        }
                        outputList[r].RemoveAt(removeOutputListItemIndex);
                    }

                    // The counts of removed columns are added into the last column, so each row's
                    // overall total stays the same. Example: removed cells 3 and 2 with a last
                    // cell of 7 give 12.
                    if (trimmedCasesTotal > 0)
                    {
                        var otherEntry = outputList[r][outputList[r].Count - 1];
                        long otherTotal = 0;
                        if (!string.IsNullOrEmpty(otherEntry))
                        {
                            otherTotal = long.Parse(otherEntry);
                        }
                        otherTotal += trimmedCasesTotal;
                        if (otherTotal == 0)
                        {
                            outputList[r][outputList[r].Count - 1] = string.Empty;
                        }
                        else
                        {
                            outputList[r][outputList[r].Count - 1] = otherTotal.ToString();
                        }
                    }
                }

                // Merge excess year columns into the last column
                var yearColumnsToRemove = outputHeader.Count - 6;
                // When the header has 11 or more columns, columns 9 through Count-2 are merged
                // into the last column. Example: 13 columns lose indexes 9–11, leaving 10. Any
                // header with 10 or fewer columns is left alone, so the output never goes over 10
                // columns.
                if (yearColumnsToRemove >= 5)
                {
                    int oldestYearColumnIndex = 9;
                    int mostRecentYearColumnIndex = outputHeader.Count - 2;

                    // The header range is removed once here, and the matching cells are removed
                    // row by row below. Both use the same start index and count.
                    outputHeader.RemoveRange(oldestYearColumnIndex, mostRecentYearColumnIndex - oldestYearColumnIndex + 1);
                    for (int r = 0; r <= outputList.Count - 1; r++)
                    {
                        var otherEntry = outputList[r][outputList[r].Count - 1];
                        long otherTotal = 0;
                        if (!string.IsNullOrEmpty(otherEntry))
                        {
                            otherTotal = long.Parse(otherEntry);
                        }

                        // The cells are summed before they are removed. Empty cells count as 0,
                        // and a total of 0 leaves the last cell empty.
                        for (int v = oldestYearColumnIndex; v <= mostRecentYearColumnIndex; v++)
                        {
                            string currentEntry = outputList[r][v];
                            if (!string.IsNullOrEmpty(currentEntry))
                            {
                                otherTotal += long.Parse(currentEntry);
                            }
                        }
                        if (otherTotal == 0)
                        {
                            outputList[r][outputList[r].Count - 1] = string.Empty;
                        }
                        else
                        {
                            outputList[r][outputList[r].Count - 1] = otherTotal.ToString();
                        }

                        outputList[r].RemoveRange(oldestYearColumnIndex, mostRecentYearColumnIndex - oldestYearColumnIndex + 1);
                    }
                }

                // The header is written first, then one line per row, in the order the rows were
                // read.
                using var labSpecimenDateWriter = new StreamWriter(string.Format("{0}{1}", Globals.TemporaryFilesPath, FilteredOutputFiles.TopFiveLabsBySpecimenYear.FileName));
                labSpecimenDateWriter.WriteLine(outputHeader.ToLine(",", false));
                foreach (var outputLine in outputList)
                {
                    labSpecimenDateWriter.WriteLine(outputLine.ToLine(",", false));
                }
            }
        }

        /// <summary>
        /// For each tuple, reads the two summary files named by Item1 and Item2 from the temporary
        /// folder. It sums column 17 over all data rows of each file, and writes "first/prior
        /// (percent)" as the only line of the Item3 file. A tuple is skipped when either source
        /// file is missing.
        /// </summary>
        protected static void GenerateResistanceProfileRatioFiles(List<Tuple<string, string, string>> fileSets)
        {
            foreach (var fileSet in fileSets)
            {
                var firstYearPath = Globals.TemporaryFilesPath + fileSet.Item1;
                var priorYearPath = Globals.TemporaryFilesPath + fileSet.Item2;
                var destinationPath = Globals.TemporaryFilesPath + fileSet.Item3;

                if (File.Exists(firstYearPath) && File.Exists(priorYearPath))
                {
                    var firstHeaders = Array.Empty<string>();
                    var firstYear = new List<string[]>();

                    using (var resSummaryReader = new StreamReader(firstYearPath))
                    {
                        int temp = 0;
                        // The header line is read and then ignored. Only the data rows are used.
                        TorroTec.Misc.ParseDelimitedLine(resSummaryReader.ReadLine(), ",", true, ref temp, ref firstHeaders, 0, false);
                        while (!resSummaryReader.EndOfStream)
                        {
                            var line = Array.Empty<string>();
                            int temp2 = 0;
                            TorroTec.Misc.ParseDelimitedLine(resSummaryReader.ReadLine(), ",", true, ref temp2, ref line, 0, false);
                            firstYear.Add(line);
                        }
                    }

                    var priorHeaders = Array.Empty<string>();
                    var priorYear = new List<string[]>();

                    using (var resSummaryReader = new StreamReader(priorYearPath))
                    {
                        int temp = 0;
                        TorroTec.Misc.ParseDelimitedLine(resSummaryReader.ReadLine(), ",", true, ref temp, ref priorHeaders, 0, false);
                        while (!resSummaryReader.EndOfStream)
                        {
                            var line = Array.Empty<string>();
                            int temp2 = 0;
                            TorroTec.Misc.ParseDelimitedLine(resSummaryReader.ReadLine(), ",", true, ref temp2, ref line, 0, false);
                            priorYear.Add(line);
                        }
                    }

                    // Every data row must have a whole number in column 17. An empty or
                    // non-numeric cell makes long.Parse throw.
                    var firstTotal = firstYear.Select(r => long.Parse(r[17])).Sum();
                    var priorTotal = priorYear.Select(r => long.Parse(r[17])).Sum();

                    using var ratioWriter = new StreamWriter(destinationPath);
                    // The percentage is first divided by prior. Example: 120 and 100 give "120/100
                    // (120%)" before formatting. The output file has no header, only this single
                    // line.
                    ratioWriter.WriteLine(String.Format("{0}/{1} ({2:P0})", WordReportLibrary.FormatWordTableValue(firstTotal.ToString(), false, true), WordReportLibrary.FormatWordTableValue(priorTotal.ToString(), false, true), (double)firstTotal / priorTotal).Quote(",", false));
                }
            }

        }
    }
}
