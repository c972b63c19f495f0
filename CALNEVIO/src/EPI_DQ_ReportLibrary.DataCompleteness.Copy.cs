/*
 * Builds the CSV tables that the Epi and DQ Word report reads from the temporary files folder.
 * GenerateDataCompletenessMetrics scans isolate records in SQLite, Access or dBASE input files and
 * writes, for each of eight fields, the percentage of non-blank values and the percentage that
 * match a standard code list. DataCompletenessAndValiditySubsection writes a heading and an
 * explanatory paragraph, calls that method, and then inserts the Tables.DataCompleteness table.
 * The other methods reshape CSV files that earlier analysis steps wrote under
 * Globals.TemporaryFilesPath: they count laboratories, build a cut-down lab-by-specimen-year
 * table, and compute resistance-to-organism count ratios. Files in that folder are the only state
 * these methods share, so each reader depends on its input file having been written first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.DataManipulation;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.EPI_Libary;
using static CALNEVIO.EPI_Libary.AnalysisOutputFiles;
using static CALNEVIO.CALNEVIO_Main;

namespace CALNEVIO
{
    // Epi and DQ report library
    // Containes methods relevant to the Epi and DQ Reports
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        /// <summary>
        /// Counts in a single pass over every record of every input file, then writes one Total row
        /// and one row per field to the DataCompleteness output file; writes nothing at all when
        /// the files hold no records.
        /// </summary>
        private static void GenerateDataCompletenessMetrics(List<string> inputFileList)
        {
            // These eight fields are the only ones measured; the output rows are later sorted by
            // field name, so the order here does not matter.
            var dataFieldsToConsider = new List<string>(new string[] { CommonFields.Origin.PatientID, CommonFields.Origin.Age, CommonFields.Origin.Sex, CommonFields.Location.Ward, CommonFields.Location.WardType, CommonFields.Specimen.SpecimenDate, CommonFields.Hidden.SpecimenTypeNumeric, CommonFields.Microbiology.Organism });

            long totalRecordsCount = 0L;
            var dataFieldNonBlankCounts = new Dictionary<string, long>();
            var dataFieldRecommendedValueCounts = new Dictionary<string, long>();
            // Only Sex, WardType, SpecimenTypeNumeric and Organism get a code list; PatientID,
            // Age, Ward and SpecimenDate are measured for completeness only. Each set ignores
            // case, so "m" matches "M".
            Dictionary<string, HashSet<string>> standardCodeListByDataField = new Dictionary<string, HashSet<string>>();
            var sexCodeHashSet = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            foreach (CodeText code in SexCategories.DefaultList(Globals.s_applicationCodePath).Skip(1)) // Skip 'no reply' since it is blank
                sexCodeHashSet.Add(code.Code);
            standardCodeListByDataField.Add(CommonFields.Origin.Sex, sexCodeHashSet);
            var wardTypeCodeHashSet = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            foreach (CodeText code in LocationTypes.DefaultList(Globals.s_applicationCodePath).Skip(1)) // Skip 'no reply' since it is blank
                wardTypeCodeHashSet.Add(code.Code);
            standardCodeListByDataField.Add(CommonFields.Location.WardType, wardTypeCodeHashSet);
            var specimenNumericCodeHashSet = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            foreach (var temp in Globals.s_specimens.Skip(1).Select(s => s.SpecimenTypeNumber)) // Skip 'no reply' since it is blank
                specimenNumericCodeHashSet.Add(temp);
            standardCodeListByDataField.Add(CommonFields.Hidden.SpecimenTypeNumeric, specimenNumericCodeHashSet);
            var organismCodeHashSet = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            // Organism codes come from the ORG column of the currently loaded organisms table,
            // with nothing skipped.
            foreach (DataRow organismRow in Globals.s_currentOrganismsTable.Rows)
                organismCodeHashSet.Add(DatabaseHelper.NullSafeString(organismRow["ORG"]));
            standardCodeListByDataField.Add(CommonFields.Microbiology.Organism, organismCodeHashSet);

            // Zero out all of the counters
            foreach (string dataField in dataFieldsToConsider)
                dataFieldNonBlankCounts.Add(dataField, 0L);
            // Recommended-value counters exist only for the four coded fields, which keeps the
            // denominator of the overall "standard codes" percentage at four fields.
            foreach (string dataField in standardCodeListByDataField.Keys)
                dataFieldRecommendedValueCounts.Add(dataField, 0L);

            // Iterate over each record and increment the counts
            foreach (string fileName in inputFileList)
            {
                // Chooses the reader by file type: SQLite, then Access, and otherwise a dBASE
                // file. All three branches apply the same counting rules.
                if (fileName.IsSQLite())
                {
                    using (var dbaseConn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(fileName)))
                    {
                        dbaseConn.Open();
                        var tableSchema = SQLite_Database.GetTableSchema(dbaseConn, DatabaseHelper.IsolatesTableName);
                        var schemaDataFields = tableSchema.Select(f => f.Key).ToList();
                        // Intersect keeps only wanted fields that exist in this file's isolates
                        // table, so fields the file lacks are never selected. Their counters stay
                        // unchanged while its rows still add to the record total, which lowers
                        // those fields' percentages.
                        var dataFields = dataFieldsToConsider.Intersect(schemaDataFields).ToList();
                        // Don't select any fields not in the input file
                        var selectStatement = $"SELECT {string.Join(", ", dataFields.Select(f => $"[{f}]"))} FROM [{DatabaseHelper.IsolatesTableName}]";
                        using (var cmd = new SQLiteCommand(selectStatement, dbaseConn))
                        {
                            using (SQLiteDataReader dr = cmd.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    // Every row counts toward the total, even if all of its
                                    // measured fields are blank.
                                    totalRecordsCount += 1L;
                                    foreach (string dataField in dataFields)
                                    {
                                        // SpecimenDate is tested as a date rather than as text: it
                                        // counts as filled when NullSafeDate gives anything other
                                        // than DateTime.MinValue. It is never checked against a
                                        // code list.
                                        if ((dataField ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                                        {
                                            if (DatabaseHelper.NullSafeDate(dr[dataField]) != DateTime.MinValue)
                                                dataFieldNonBlankCounts[dataField] += 1L;
                                        }
                                        else
                                        {
                                            // Trimming comes before both the blank test and the
                                            // code lookup, so " F " counts as filled and matches
                                            // "F".
                                            string dataValue = DatabaseHelper.NullSafeString(dr[dataField]).Trim();
                                            if (!string.IsNullOrWhiteSpace(dataValue))
                                            {
                                                dataFieldNonBlankCounts[dataField] += 1L;
                                                // The ContainsKey guard skips the lookup for the
                                                // uncoded fields PatientID, Age and Ward.
                                                if (standardCodeListByDataField.ContainsKey(dataField) && standardCodeListByDataField[dataField].Contains(dataValue))
                                                    dataFieldRecommendedValueCounts[dataField] += 1L;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else if (fileName.IsAccess())
                {
                    // The Access branch works like the SQLite branch, but it opens the file over
                    // OleDb and reads the schema through AccessManipulationLibrary.
                    using (var accessConn = new OleDbConnection(DatabaseHelper.GetConnectionString(fileName)))
                    {
                        accessConn.Open();
                        var tableSchema = TorroTec.DataManipulation.AccessManipulationLibrary.GetTableSchema(accessConn, DatabaseHelper.IsolatesTableName);
                        var schemaDataFields = tableSchema.Select(f => f.Key).ToList();
                        var dataFields = dataFieldsToConsider.Intersect(schemaDataFields).ToList();

                        // Don't select any fields not in the input file
                        var selectStatement = $"SELECT {string.Join(", ", dataFields.Select(f => $"[{f}]"))} FROM [{DatabaseHelper.IsolatesTableName}]";
                        using (var cmd = new OleDbCommand(selectStatement, accessConn))
                        {
                            using (OleDbDataReader dr = cmd.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    totalRecordsCount += 1L;
                                    foreach (string dataField in dataFields)
                                    {
                                        if ((dataField ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                                        {
                                            if (DatabaseHelper.NullSafeDate(dr[dataField]) != DateTime.MinValue)
                                                dataFieldNonBlankCounts[dataField] += 1L;
                                        }
                                        else
                                        {
                                            string dataValue = DatabaseHelper.NullSafeString(dr[dataField]).Trim();
                                            if (!string.IsNullOrWhiteSpace(dataValue))
                                            {
                                                dataFieldNonBlankCounts[dataField] += 1L;
                                                if (standardCodeListByDataField.ContainsKey(dataField) && standardCodeListByDataField[dataField].Contains(dataValue))
                                                    dataFieldRecommendedValueCounts[dataField] += 1L;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    int unused = 0;
                    ushort unused2 = 0;
                    // The dBASE schema is converted to the same key/value form as the database
                    // schemas, so the same Intersect filter applies; the two ref outputs are
                    // discarded.
                    var tableSchema = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(dBASE_Library.GetSchema(fileName, ref unused, ref unused2));
                    var schemaDataFields = tableSchema.Select(f => f.Key).ToList();
                    var dataFields = dataFieldsToConsider.Intersect(schemaDataFields).ToList();

                    // The dBASE text is decoded with the Windows OEM encoding chosen for the
                    // laboratory's country code.
                    using (var dbaseRdr = new dBASE_Library.Reader(fileName, WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode), null, false, false, null))
                    {
                        var recordData = dbaseRdr.GetNextRecord(false);
                        // GetNextRecord gives null once records run out, which ends the loop; the
                        // dBASE record is indexed by field name like the data readers above.
                        while (recordData is object)
                        {
                            totalRecordsCount += 1L;
                            foreach (string dataField in dataFields)
                            {
                                if ((dataField ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                                {
                                    if (DatabaseHelper.NullSafeDate(recordData[dataField]) != DateTime.MinValue)
                                        dataFieldNonBlankCounts[dataField] += 1L;
                                }
                                else
                                {
                                    string dataValue = DatabaseHelper.NullSafeString(recordData[dataField]).Trim();
                                    if (!string.IsNullOrWhiteSpace(dataValue))
                                    {
                                        dataFieldNonBlankCounts[dataField] += 1L;
                                        if (standardCodeListByDataField.ContainsKey(dataField) && standardCodeListByDataField[dataField].Contains(dataValue))
                                            dataFieldRecommendedValueCounts[dataField] += 1L;
                                    }
                                }
                            }
                            recordData = dbaseRdr.GetNextRecord(false);
                        }
                    }
                }
            }

            // With zero records, no file is written and the divisions below are never reached.
            if (totalRecordsCount > 0L)
            {
                var outputColumnCaptions = new List<string>(new string[] { Resources.DataField, Resources.PercentCompleted, Resources.PercentUseOfStandardCodes });
                long totalNonBlankCount = dataFieldNonBlankCounts.Sum(c => c.Value);
                // The overall completeness divides by every tracked field times every record.
                // Example: 8 fields, 100 records and 600 non-blank values give 600 / 800 = 75%.
                double nonBlankPercentage = (double)totalNonBlankCount / (dataFieldNonBlankCounts.Keys.Count * totalRecordsCount);
                long totalRecommendedCount = dataFieldRecommendedValueCounts.Sum(c => c.Value);
                // The overall standard-code use spans only the four coded fields. Example: 100
                // records with 300 matching values give 300 / 400 = 75%.
                double recommendedPercentage = (double)totalRecommendedCount / (dataFieldRecommendedValueCounts.Keys.Count * totalRecordsCount);
                using (var outputFile = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.DataCompleteness.FileName))
                {
                    outputFile.WriteLine(outputColumnCaptions.ToLine(","));
                    // The Total row comes first; P0 formats each ratio as a whole-number
                    // percentage.
                    outputFile.WriteLine(new string[] { Resources.Total, $"{nonBlankPercentage:P0}", $"{recommendedPercentage:P0}" }.ToLine(","));
                    // Rows are sorted by internal field name, not by the translated caption shown
                    // in the first column.
                    foreach (string includedField in dataFieldsToConsider.OrderBy(f => f))
                    {
                        string includedFieldText = includedField;
                        // The caption is the translated description of the matching lab data field
                        // (the list's first entry is skipped). When no entry matches, the raw
                        // field name is shown.
                        if (Globals.s_labDataFields.Skip(1).Any(f => (f.dbName ?? "") == (includedField ?? "")))
                            includedFieldText = DynamicTranslator.DataField(Globals.s_labDataFields.Skip(1).First(f => (f.dbName ?? "") == (includedField ?? "")).Description);

                        // Fields without a code list keep an empty third column rather than
                        // showing 0%.
                        string recValUsed = string.Empty;
                        if (dataFieldRecommendedValueCounts.ContainsKey(includedField))
                            recValUsed = $"{(double)dataFieldRecommendedValueCounts[includedField] / totalRecordsCount:P0}";
                        // Per-field completeness uses the same record total. Example: 90 non-blank
                        // ages out of 120 records prints 75%.
                        var outputColumns = new List<string>(new string[] { includedFieldText, $"{(double)dataFieldNonBlankCounts[includedField] / totalRecordsCount:P0}", recValUsed });
                        outputFile.WriteLine(outputColumns.ToLine(","));
                    }
                }
            }
        }

        /// <summary>
        /// Walks header columns from variableColumnsStartingIndex to the end. It records the index
        /// of each non-empty column in variableColumnsToInclude and appends its caption to
        /// outputHeader, so the two caller-owned lists stay aligned. The first column is copied
        /// as-is; later columns named "m" or "f" (any case) become the localized Male or Female
        /// text, and all others are copied unchanged.
        /// </summary>
        private static void TranslateSexColumnNames(string[] header, int variableColumnsStartingIndex, List<int> variableColumnsToInclude, List<string> outputHeader)
        {
            for (int columnIndex = variableColumnsStartingIndex, loopTo = header.Length - 1; columnIndex <= loopTo; columnIndex++)
            {
                if (!string.IsNullOrEmpty(header[columnIndex]))
                {
                    variableColumnsToInclude.Add(columnIndex);
                    // The starting column is never translated, even if its text is "m" or "f".
                    if (columnIndex == variableColumnsStartingIndex)
                    {
                        outputHeader.Add(header[columnIndex]);
                    }
                    else
                    {
                        // ToLowerInvariant makes "M" and "m" match the same case.
                        switch (header[columnIndex].ToLowerInvariant() ?? "")
                        {
                            case "m":
                                {
                                    outputHeader.Add(Resources.Male);
                                    break;
                                }

                            case "f":
                                {
                                    outputHeader.Add(Resources.Female);
                                    break;
                                }

                            default:
                                {
                                    outputHeader.Add(header[columnIndex]);
                                    break;
                                }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds the completeness subsection as a Heading2 titled with the section number prefix,
        /// followed by a fixed English paragraph and the metrics table.
        /// </summary>
        protected static void DataCompletenessAndValiditySubsection(WordprocessingDocument wordDoc, string sectionNumberDisplayText, List<string> inputFileList)
        {
            AddParagraph(wordDoc, $"{sectionNumberDisplayText} {Resources.CompletenessAndValidityOfDataEntry}", "Heading2");
            AddParagraph(wordDoc, "The below table presents statistics for the completeness of data entry for some high priority data fields.  The table also presents statistics for the use of valid CALNEVIO codes.  CALNEVIO users are not required to use CALNEVIO codes, but it is recommended to facilitate data sharing and standardized public health reporting.");
            // The metrics file is generated here, so it must run before AddTableFromFile reads the
            // table.
            GenerateDataCompletenessMetrics(inputFileList);
            AddTableFromFile(wordDoc, Tables.DataCompleteness, "Data entry completeness and quality metrics");
        }
        /// <summary>
        /// Counts the data lines after the header of the lab-by-specimen-year file. Example: a
        /// header plus three lines gives 3. Returns 0 when the file is missing or empty.
        /// </summary>
        protected static int GetLaboratoryCount()
        {
            string tempFilePath = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.LaboratoryBySpecimenYear.FileName;
            int returnValue = 0;
            if (File.Exists(tempFilePath))
            {
                using (var inputFile = new StreamReader(tempFilePath))
                {
                    // Read past header
                    inputFile.ReadLine();
                    while (!inputFile.EndOfStream)
                    {
                        // Unchecked addition wraps on overflow rather than throwing.
                        returnValue = unchecked(returnValue + 1);
                        inputFile.ReadLine();
                    }
                }
            }
            return returnValue;
        }

        // Generates a file containing the top five lab by speciemn year table with additional columns removed and arranged to match the word report template
        protected static void GenerateTopFiveLabsBySpecimenYearTable(bool multipleLaboratories)
        {
            // The input row has fixed columns 0 to 13 and further columns from 14 onward. The
            // output keeps four fixed columns, then input column 14 onward, so the last column is
            // the row total and output columns 5 to second-to-last hold year counts.
            string inputFilePath = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.LaboratoryBySpecimenYear.FileName;
            if (File.Exists(inputFilePath))
            {
                string[] inputHeader = Array.Empty<string>();
                var tableLines = new List<string[]>();
                using (var inputFile = new StreamReader(inputFilePath))
                {
                    int unused = 0;
                    Misc.ParseDelimitedLine(inputFile.ReadLine(), ",", true, ref unused, ref inputHeader, 0, false);
                    while (!inputFile.EndOfStream)
                    {
                        string[] inputLine = Array.Empty<string>();
                        int unused1 = 0;
                        Misc.ParseDelimitedLine(inputFile.ReadLine(), ",", true, ref unused1, ref inputLine, 0, false);
                        tableLines.Add(inputLine);
                    }
                }

                // Trim columns that aren't relevant
                int yearColumnCount = inputHeader.Length - 14;
                var outputHeader = new List<string>();
                // With several laboratories, the second column header joins input headers 9 and
                // 10, matching the combined value built for each row below.
                if (multipleLaboratories == true)
                    outputHeader.AddRange(new string[] { inputHeader[4], $"{inputHeader[9]} {inputHeader[10]}", inputHeader[11], inputHeader[13] });
                else
                    outputHeader.AddRange(new string[] { inputHeader[4], inputHeader[9], inputHeader[11], inputHeader[13] });
                for (int yearIndex = 14, loopTo = 14 + yearColumnCount - 1; yearIndex <= loopTo; yearIndex++)
                    outputHeader.Add(inputHeader[yearIndex]);
                var outputTableLines = new List<List<string>>();
                for (int tableLineIndex = 0, loopTo1 = tableLines.Count - 1; tableLineIndex <= loopTo1; tableLineIndex++)
                {
                    string[] tableLine = tableLines[tableLineIndex];
                    var outputTableLine = new List<string>();
                    // Example: with tableLine[9] = "120" and tableLine[10] = "15", the second
                    // column becomes the formatted 120 followed by " (15%)".
                    if (multipleLaboratories == true)
                        outputTableLine.AddRange(new string[] { tableLine[4], $"{FormatWordTableValue(tableLine[9], false, false, false)} ({tableLine[10]}%)", tableLine[11], tableLine[13] });
                    else
                        outputTableLine.AddRange(new string[] { tableLine[4], tableLine[9], tableLine[11], tableLine[13] });
                    outputTableLine.AddRange(tableLine.Skip(14));
                    outputTableLines.Add(outputTableLine);
                }

                // Trim off years which don't have values in any cells
                var yearColumnTotals = new List<long>();
                // Sums each year column across all rows, from output column 5 through the
                // second-to-last column, so column 4 and the total column are never trimmed.
                for (int yearIndex = 5, loopTo2 = outputHeader.Count - 2; yearIndex <= loopTo2; yearIndex++)
                {
                    int tempIndex = yearIndex;
                    yearColumnTotals.Add(outputTableLines.Select(r =>
                        {
                            string value = r[tempIndex];
                            // Empty cells count as zero; any other text must parse as a long, or
                            // long.Parse throws.
                            return string.IsNullOrEmpty(value) ? 0L : long.Parse(value);
                        }).Sum());
                }
                // Each index that TrimColumns returns is an offset from output column 5, so 5 is
                // added back to it before removal.
                var zeroColumns = TrimColumns(yearColumnTotals, 0.1d);
                foreach (int zeroColumn in zeroColumns)
                {
                    int columnToZero = 5 + zeroColumn;
                    outputHeader.RemoveAt(columnToZero);
                }
                for (int outputTableLineIndex = 0, loopTo3 = outputTableLines.Count - 1; outputTableLineIndex <= loopTo3; outputTableLineIndex++)
                {
                    long droppedColumnsTotal = 0L;
                    foreach (int zeroColumn in zeroColumns)
                    {
                        int columnToZero = 5 + zeroColumn;
                        // The cell value is read before RemoveAt, so its count can be moved into
                        // the row total rather than lost.
                        string value = outputTableLines[outputTableLineIndex][columnToZero];
                        if (!string.IsNullOrEmpty(value))
                            droppedColumnsTotal += long.Parse(value);
                        outputTableLines[outputTableLineIndex].RemoveAt(columnToZero);
                    }
                    // A dropped count is added to the last column, and a total that sums to zero
                    // is written as an empty cell to match the blank style of the input.
                    if (droppedColumnsTotal > 0L)
                    {
                        string totalValue = outputTableLines[outputTableLineIndex][outputTableLines[outputTableLineIndex].Count - 1];
                        long totalParsed = 0L;
                        if (!string.IsNullOrEmpty(totalValue))
                            totalParsed = long.Parse(totalValue);
                        totalParsed += droppedColumnsTotal;
                        if (totalParsed == 0L)
                            outputTableLines[outputTableLineIndex][outputTableLines[outputTableLineIndex].Count - 1] = "";
                        else
                            outputTableLines[outputTableLineIndex][outputTableLines[outputTableLineIndex].Count - 1] = totalParsed.ToString();
                    }
                }

                // Trim off the older year columns and add their counts to the last column
                if (outputHeader.Count - 6 > 4)
                {
                    int firstOldYearColumnIndex = 9;
                    int lastOldYearColumnIndex = outputHeader.Count - 2;
                    // Example: a 13-column header loses columns 9 to 11, leaving 10 columns, and
                    // each row's total absorbs those three counts.
                    outputHeader.RemoveRange(firstOldYearColumnIndex, lastOldYearColumnIndex - firstOldYearColumnIndex + 1);
                    for (int outputTableLineIndex = 0, loopTo4 = outputTableLines.Count - 1; outputTableLineIndex <= loopTo4; outputTableLineIndex++)
                    {
                        string totalValue = outputTableLines[outputTableLineIndex][outputTableLines[outputTableLineIndex].Count - 1];
                        long totalParsed = 0L;
                        if (!string.IsNullOrEmpty(totalValue))
                            totalParsed = long.Parse(totalValue);
                        // Old-year values are summed before RemoveRange, while the indices still
                        // point at the original positions.
                        for (int yearColumnIndex = firstOldYearColumnIndex, loopTo5 = lastOldYearColumnIndex; yearColumnIndex <= loopTo5; yearColumnIndex++)
                        {
                            string yearColumnValue = outputTableLines[outputTableLineIndex][yearColumnIndex];
                            if (!string.IsNullOrEmpty(yearColumnValue))
                                totalParsed += long.Parse(yearColumnValue);
                        }
                        if (totalParsed == 0L)
                            outputTableLines[outputTableLineIndex][outputTableLines[outputTableLineIndex].Count - 1] = "";
                        else
                            outputTableLines[outputTableLineIndex][outputTableLines[outputTableLineIndex].Count - 1] = totalParsed.ToString();
                        outputTableLines[outputTableLineIndex].RemoveRange(firstOldYearColumnIndex, lastOldYearColumnIndex - firstOldYearColumnIndex + 1);
                    }
                }
                // Writes the reshaped header and rows as comma-joined lines to the
                // TopFiveLabsBySpecimenYear output file, overwriting any earlier copy.
                using (var outputFile = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.TopFiveLabsBySpecimenYear.FileName))
                {
                    outputFile.WriteLine(outputHeader.ToLine(","));
                    foreach (var outputLine in outputTableLines)
                        outputFile.WriteLine(outputLine.ToLine(","));
                }
            }
        }

        /// <summary>
        /// Each tuple names a resistance CSV, an organism CSV and an output file, all relative to
        /// the temporary files folder. A set is skipped when either input file is missing.
        /// </summary>
        protected static void GenerateResistanceProfileRatioFiles(List<Tuple<string, string, string>> fileSets)
        {
            foreach (Tuple<string, string, string> fileSet in fileSets)
            {
                // Determine overall resistance profile
                string resistanceFilePath = Globals.TemporaryFilesPath + fileSet.Item1;
                string organismFilePath = Globals.TemporaryFilesPath + fileSet.Item2;
                string outputFilePath = Globals.TemporaryFilesPath + fileSet.Item3;
                if (File.Exists(resistanceFilePath) && File.Exists(organismFilePath))
                {
                    string[] inputHeader = Array.Empty<string>();
                    var resistanceLines = new List<string[]>();
                    using (var inputFile = new StreamReader(resistanceFilePath))
                    {
                        int unused = 0;
                        Misc.ParseDelimitedLine(inputFile.ReadLine(), ",", true, ref unused, ref inputHeader, 0, false);
                        while (!inputFile.EndOfStream)
                        {
                            string[] inputLine = Array.Empty<string>();
                            int unused1 = 0;
                            Misc.ParseDelimitedLine(inputFile.ReadLine(), ",", true, ref unused1, ref inputLine, 0, false);
                            resistanceLines.Add(inputLine);
                        }
                    }

                    // The header is read only to move past it; the reset keeps the organism header
                    // separate from the resistance header.
                    inputHeader = Array.Empty<string>();
                    var organismLines = new List<string[]>();
                    using (var inputFile = new StreamReader(organismFilePath))
                    {
                        int unused = 0;
                        Misc.ParseDelimitedLine(inputFile.ReadLine(), ",", true, ref unused, ref inputHeader, 0, false);
                        while (!inputFile.EndOfStream)
                        {
                            string[] inputLine = Array.Empty<string>();
                            int unused1 = 0;
                            Misc.ParseDelimitedLine(inputFile.ReadLine(), ",", true, ref unused1, ref inputLine, 0, false);
                            organismLines.Add(inputLine);
                        }
                    }
                    // Sums column 17 of every data row in each file. Every row must hold a number
                    // there, or long.Parse throws.
                    long firstCount = resistanceLines.Select(r => long.Parse(r[17])).Sum();
                    long secondCount = organismLines.Select(r => long.Parse(r[17])).Sum();
                    using (var outputFile = new StreamWriter(outputFilePath))
                        outputFile.WriteLine($"{FormatWordTableValue(firstCount.ToString(), false, true, false)}/{FormatWordTableValue(secondCount.ToString(), false, true, false)} ({(double)firstCount / secondCount:P0})".Quote(","));
                }
            }
        }
    }
}
