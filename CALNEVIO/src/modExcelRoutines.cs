/*
 * Exports an analysis recordset from an SQLite reader into an EPPlus workbook and saves it.
 * ExcelSaveRecordsetToFile drives the flow: ExcelCreateOrOpenWorkbook yields a package, a sheet is
 * reused or added and given a unique caption by ExcelRenameWorksheet,
 * ExcelSaveRecordsetToWorksheet writes the headings and records, ExcelCreateCharts may add column
 * charts, and ExcelSaveFile drops the placeholder sheet, orders sheets by numeric prefix and
 * writes the file. Globals.s_batchMode suppresses dialogs in several places, and
 * Globals.Analysis.Study decides which fields are exported. The package is disposed before the
 * user is offered to open the saved file.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;

namespace CALNEVIO
{
    internal static class modExcelRoutines
    {
        /// <summary>
        /// Adds a sheet under the given name; gridlines are hidden unless displayGridLines is true,
        /// which is how sheets added by ExcelSaveRecordsetToFile get no gridlines.
        /// </summary>
        public static OfficeOpenXml.ExcelWorksheet ExcelAddWorksheet(OfficeOpenXml.ExcelPackage package, string sheetName = "Sheet", bool displayGridLines = false)
        {
            var worksheet = package.Workbook.Worksheets.Add(sheetName);

            worksheet.View.ShowGridLines = displayGridLines;

            return worksheet;
        }

        /// <summary>
        /// Builds an A1-style reference from 1-based indexes, with one letter for columns 1 to 26
        /// and two for 27 to 702. Example: row 5, column 28 gives 27 / 26 = 1, which is "A", and
        /// (27 % 26) + 1 = 2, which is "B", so "AB5", or "$AB$5" when isFixedReference is true.
        /// </summary>
        public static string ExcelCellLetters(int rowIndex, int columnIndex, bool isFixedReference)
        {
            // Excel columns are 1-indexed letters; include the AA/AB/... form for multi-letter columns for use with Excel.
            var columnFirstIndex = (columnIndex - 1) / 26;
            var columnSecondIndex = ((columnIndex - 1) % 26) + 1;
            // Adding 64 maps 1..26 onto the capitals 'A'..'Z'; a zero first index means a single
            // letter, e.g. column 26 gives 25 / 26 = 0 and a second index of 26, so "Z".
            var columnLetters = columnFirstIndex == 0 ? ((char)(64 + columnSecondIndex)).ToString() : ((char)(64 + columnFirstIndex)).ToString() + ((char)(64 + columnSecondIndex)).ToString();
            var rowReference = rowIndex.ToString();
            if (isFixedReference == false)
            {
                return columnLetters + rowReference;
            }
            else
            {
                // Both the column and the row are anchored, so the reference does not shift when a
                // formula holding it is copied in Excel.
                return "$" + columnLetters + "$" + rowReference;
            }
        }

        /// <summary>
        /// Returns a package to write into, or null when an existing file is not being appended to
        /// and ReplaceFile reports false. isNewExcelFile tells the caller the package was built
        /// empty, in which case its only sheet is the placeholder "Sheet1".
        /// </summary>
        public static OfficeOpenXml.ExcelPackage ExcelCreateOrOpenWorkbook(string excelFilePath, string excelFileName, bool appendFile, out bool isNewExcelFile)
        {
            var fileExists = false;
            isNewExcelFile = false;
            if (modDatabaseTools.FileExists(excelFilePath, excelFileName, true, ref fileExists))
            {
                if (!appendFile)
                {
                    if (!TorroTec.FileHelper.ReplaceFile(excelFilePath, excelFileName, !Globals.s_batchMode))
                    {
                        return null;
                    }

                    // The old file is not read back; the package below is built empty.
                    isNewExcelFile = true;
                }
            }
            else
            {
                isNewExcelFile = true;
            }

            var fileInfo = new FileInfo(Path.Combine(excelFilePath, excelFileName));
            // When appending but no file is on disk at the combined path, an empty package is
            // built here instead of opening a missing file.
            if (isNewExcelFile || fileInfo.Exists == false)
            {
                // The placeholder Sheet1 gives the caller a sheet to write into; ExcelSaveFile
                // deletes it when other sheets exist.
                var package = new OfficeOpenXml.ExcelPackage();
                package.Workbook.Worksheets.Add("Sheet1");
                return package;
            }
            else
            {
                // Existing sheets are kept; the caller adds its new sheet after them.
                return new OfficeOpenXml.ExcelPackage(fileInfo);
            }
        }

        /// <summary>
        /// Gives the worksheet a caption not used by any other sheet, comparing names without
        /// regard to case. The truncated name is tried as is, then with suffixes 2, 3 and so on up
        /// to 500; e.g. if "04. RIS" and "04. ris2" exist, the sheet becomes "04. RIS3". After 500
        /// clashes a message is shown outside batch mode and the sheet keeps its current name.
        /// </summary>
        public static void ExcelRenameWorksheet(OfficeOpenXml.ExcelPackage excelPackage, OfficeOpenXml.ExcelWorksheet excelWorksheet, string requestedName)
        {
            const int MAX_SHEETS = 500;
            string worksheetNameTemp;
            int tries;

            string desiredName = TorroTec.String_Ext.Truncate(requestedName, 28);

            tries = 0;

            while (true)
            {
                tries += 1;

                if (tries > 1)
                {
                    worksheetNameTemp = desiredName + tries.ToString();
                }
                else
                {
                    worksheetNameTemp = desiredName;
                }

                // The sheet being renamed is part of this check, so if it already carries the
                // desired name it is given a suffix.
                if (excelPackage.Workbook.Worksheets.Any(ws => string.Equals(ws.Name, worksheetNameTemp, StringComparison.OrdinalIgnoreCase)))
                {
                    // tries counts attempts, so this is reached when every name up to desiredName
                    // + "500" is taken.
                    if (tries == MAX_SHEETS)
                    {
                        if (!Globals.s_batchMode)
                        {
                            System.Windows.Forms.MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ThereAreTooManySheetsPleaseStartANewFile);
                        }
                        // Returning here skips the assignment below, leaving the worksheet under
                        // its current name.
                        return;
                    }

                    continue;
                }
                break;
            }

            excelWorksheet.Name = worksheetNameTemp;
        }

        /// <summary>
        /// Gives the numeric prefix ExcelSaveFile sorts sheets by: "03. RIS" yields 3 and "12abc"
        /// yields 12. Blank names, names without leading digits such as "Sheet2", and digit runs
        /// too large for an int (TryParse fails) yield int.MaxValue, so they sort last.
        /// </summary>
        private static int GetWorksheetSortOrder(string worksheetName)
        {
            if (string.IsNullOrWhiteSpace(worksheetName))
            {
                return int.MaxValue;
            }

            int indexNumberEndsAt = 0;

            // Counts the leading digits, stopping at the first non-digit or at the end of the
            // name.
            while (indexNumberEndsAt < worksheetName.Length && char.IsDigit(worksheetName[indexNumberEndsAt]))
            {
                indexNumberEndsAt++;
            }

            // Unnumbered sheets sort after the numbered ones.
            if (indexNumberEndsAt == 0)
            {
                return int.MaxValue;
            }

            return int.TryParse(worksheetName.Substring(0, indexNumberEndsAt), out var sortOrder) ? sortOrder : int.MaxValue;
        }

        /// <summary>
        /// Finalises and writes the workbook. The placeholder "Sheet1" is removed only when other
        /// sheets exist, and the name match is case-sensitive. Sheets are then ordered by numeric
        /// prefix and, for equal prefixes, by name without regard to case; the first sheet is
        /// selected before SaveAs writes to the combined path.
        /// </summary>
        public static void ExcelSaveFile(OfficeOpenXml.ExcelPackage package, string outputFilePath, string outputFileName)
        {
            var worksheets = package.Workbook.Worksheets.ToList();

            var sheet1 = worksheets.FirstOrDefault(s => s.Name == "Sheet1");
            if (sheet1 != null && worksheets.Count > 1)
            {
                package.Workbook.Worksheets.Delete(sheet1);
                worksheets.Remove(sheet1);
            }

            // Moving each sheet to the front in reverse sort order leaves them ascending. Example:
            // "02. B", "Sheet3", "01. A" sort to 01, 02, Sheet3; reversed and moved in turn,
            // Sheet3 goes first, then 02 in front of it, then 01, giving 01, 02, Sheet3. ToList
            // fixes the order before MoveToStart changes the collection.
            foreach (var worksheet in package.Workbook.Worksheets.OrderBy(ws => GetWorksheetSortOrder(ws.Name)).ThenBy(ws => ws.Name, StringComparer.OrdinalIgnoreCase).Reverse().ToList())
            {
                package.Workbook.Worksheets.MoveToStart(worksheet.Name);
            }

            // The count check covers an empty workbook; selecting the first sheet makes its tab
            // the selected one in the saved file.
            if (package.Workbook.Worksheets.Count > 0)
            {
                package.Workbook.Worksheets.First().Select();
            }

            var newFile = new FileInfo(Path.Combine(outputFilePath, outputFileName));
            package.SaveAs(newFile);
        }

        /// <summary>
        /// Writes one analysis result to a sheet of the target file and saves it. For AMASS output
        /// an existing file is replaced rather than appended to and the sheet takes the AMASS
        /// resource caption; otherwise a sheet is added to the existing workbook and captioned "NN.
        /// analysis name". done becomes true when a step returns false, which skips saving and the
        /// open prompt; a null package returns before any work. The package is disposed whether or
        /// not the steps succeed.
        /// </summary>
        public static void ExcelSaveRecordsetToFile(string databaseFormat, string outputFilePath, string outputFileName, System.Data.SQLite.SQLiteDataReader reader, long recordCount, TorroTec.DataField[] databaseFields, DataFieldOtherInfo[] databaseFieldsOtherInfo, bool[] columnHasData, ref int analysisPart, string organism, float perctR, float perctI, float perctSDD, float perctS, float perctUnk, float perctNonSusc, string[] profileAbxHeadings, int numIsolates, int graphTot, int regressTot, float beta0, float beta1, float regressionR, bool askExcelOpen, bool formatForAMASS
)
        {
            // excelMakeCharts and the graph flags are passed by ref to GetAnalysisInfo and then to
            // the worksheet writer.
            bool excelMakeCharts = false;
            bool done = false;
            bool copyCurrentGraph = false;
            int numberOfGraphRecords = 0;
            bool graphSFv = false; bool graphMIC = false; bool graphMICHalfDilutions = false;
            int verticalGraphXFieldNum = 0;
            int recordsetStartColumn = 0;
            int recordsetEndColumn = 0;
            int recordsetStartRow = 0;
            int recordsetEndRow = 0;
            int outputFirstRow = 0;
            int outputFirstColumn = 0;

            OfficeOpenXml.ExcelPackage package = null;
            try
            {
                package = modExcelRoutines.ExcelCreateOrOpenWorkbook(outputFilePath, outputFileName, !(formatForAMASS), out var isNewExcelFile);
                if (package == null)
                {
                    return;
                }

                OfficeOpenXml.ExcelWorksheet worksheet = null;

                string analysisName = modAnalysisRoutines.GetAnalysisInfo(ref analysisPart, ref databaseFields, ref columnHasData, ref graphSFv, ref graphMIC, ref graphMICHalfDilutions, ref excelMakeCharts);

                // A new package holds only the placeholder sheet, which is reused; its gridlines
                // are turned off to match sheets made by ExcelAddWorksheet.
                if ((isNewExcelFile))
                {
                    worksheet = package.Workbook.Worksheets.First();
                    worksheet.View.ShowGridLines = false;
                }
                else
                {
                    // This temporary name is replaced by ExcelRenameWorksheet just below.
                    var sheetName = $"Sheet{package.Workbook.Worksheets.Count + 1}";
                    worksheet = modExcelRoutines.ExcelAddWorksheet(package, sheetName);
                }

                // The count includes the sheet just added, so a workbook with three sheets gains
                // "04. " + analysisName and a new package gives "01. "; that leading number is
                // what ExcelSaveFile sorts by.
                var sheetCaption = formatForAMASS ? TorroTec.Properties.Resources.NonTranslatedResources.AMASS : $"{package.Workbook.Worksheets.Count:00}. {analysisName}";
                modExcelRoutines.ExcelRenameWorksheet(package, worksheet, sheetCaption);

                outputFirstRow = 1;
                outputFirstColumn = 1;

                // A one-slot placeholder; the worksheet writer replaces it with the exported field
                // list (index 0 unused) unless the study is a scatterplot.
                var excelDataFields = new TorroTec.DataField[1];
                bool includeHeading = true;
                done = !modExcelRoutines.ExcelSaveRecordsetToWorksheet(worksheet, reader, recordCount, ref outputFirstRow, ref outputFirstColumn, includeHeading, databaseFields, databaseFieldsOtherInfo, columnHasData, ref analysisPart, organism, perctR, perctI, perctSDD, perctS, perctUnk, perctNonSusc, profileAbxHeadings, numIsolates, graphTot, regressTot, beta0, beta1, regressionR, ref graphSFv, ref graphMIC, ref graphMICHalfDilutions, ref excelDataFields, ref recordsetStartRow, ref recordsetEndRow, ref recordsetStartColumn, ref recordsetEndColumn, formatForAMASS);

                // Charts are made only for the Excel format, when the analysis asks for them and
                // the table step did not fail.
                if ((databaseFormat == TorroTec.DataFileFormats.Excel) & excelMakeCharts && done == false)
                {
                    modExcelRoutines.ConfigureAnalysisChartParameters(excelDataFields, graphSFv, graphMIC, graphMICHalfDilutions, recordsetEndColumn, recordsetStartColumn, out copyCurrentGraph, out verticalGraphXFieldNum, out int[] verticalGraphYFieldNums, out int[] horizontalGraphYStartFieldNums, out int[] horizontalGraphYNumFields, out int[] horizontalGraphChartTitleFieldNums);

                    // Charts start five rows below recordsetEndRow, aligned with the table's first
                    // column, and every record is a candidate horizontal graph.
                    outputFirstRow = recordsetEndRow + 5;
                    outputFirstColumn = recordsetStartColumn;
                    numberOfGraphRecords = (int)recordCount;
                    done = !modExcelRoutines.ExcelCreateCharts(worksheet, recordsetStartRow, copyCurrentGraph, recordsetStartColumn, outputFirstRow, outputFirstColumn, numberOfGraphRecords, verticalGraphXFieldNum, verticalGraphYFieldNums, horizontalGraphYStartFieldNums, horizontalGraphYNumFields, horizontalGraphChartTitleFieldNums);
                }

                if (!done)
                {
                    // Saving happens only when no step failed; ExcelSaveFile also removes the
                    // placeholder and reorders the sheets.
                    modExcelRoutines.ExcelSaveFile(package, outputFilePath, outputFileName);
                }
            }
            finally
            {
                package?.Dispose();
            }

            // The prompt comes after Dispose, once the saved file is complete.
            if (!done & askExcelOpen)
            {
                modExcelRoutines.AskOpenExcelFile(System.IO.Path.Combine(outputFilePath, outputFileName));
            }
        }

        /// <summary>
        /// Sets every chart output to its starting value: no copy, field 0 and empty arrays.
        /// </summary>
        private static void ConfigureAnalysisChartParameters(TorroTec.DataField[] excelDataFields, bool diskDataFound, bool micDataFound, bool micHalfDilutionsFound, int recordsetEndColumn, int recordsetStartColumn, out bool copyCurrentGraph, out int verticalGraphXFieldNum, out int[] verticalGraphYFieldNums, out int[] horizontalGraphYStartFieldNums, out int[] horizontalGraphYNumFields, out int[] horizontalGraphChartTitleFieldNums)
        {
            copyCurrentGraph = false;
            verticalGraphXFieldNum = 0;
            verticalGraphYFieldNums = Array.Empty<int>();
            horizontalGraphYStartFieldNums = Array.Empty<int>();
            horizontalGraphYNumFields = Array.Empty<int>();
            horizontalGraphChartTitleFieldNums = Array.Empty<int>();
        }

        /// <summary>
        /// Writes text after advancing the row, so currentRow ends on the written row; e.g.
        /// currentRow 4 with rowIncrement 2 writes row 6 and leaves 6. Bold and italic are always
        /// assigned, so false clears them; a fontSize of 0 or less keeps the cell's current size.
        /// </summary>
        public static void ExcelSaveText(OfficeOpenXml.ExcelWorksheet worksheet, ref int currentRow, int rowIncrement, int column, string text, bool isBold = false, bool isItalics = false, int fontSize = 0)
        {
            currentRow += rowIncrement;
            var excelRange = worksheet.Cells[currentRow, column];
            excelRange.Value = text;

            excelRange.Style.Font.Bold = isBold;
            excelRange.Style.Font.Italic = isItalics;

            if (fontSize > 0)
            {
                excelRange.Style.Font.Size = fontSize;
            }
        }

        /// <summary>
        /// Asks whether to open the file and, on Yes, hands it to the shell so the program
        /// associated with its extension opens it. Returns true only when the process start
        /// succeeds; No or a failed start returns false. Any start failure is reported as Excel not
        /// being installed, on the console in batch mode or in a message box otherwise.
        /// </summary>
        public static bool AskOpenExcelFile(string fileName, string openExcelMessage = "")
        {
            if (string.IsNullOrWhiteSpace(openExcelMessage))
            {
                // The default message shows the full path after a blank line.
                openExcelMessage = TorroTec.TorroTec_Resources.Resources.DoYouWantToOpenTheFileNow + "\r\n\r\n" + fileName;
            }

            if (System.Windows.Forms.MessageBox.Show(openExcelMessage, TorroTec.Properties.Resources.NonTranslatedResources.Excel, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly) == System.Windows.Forms.DialogResult.Yes)
            {
                try
                {
                    // UseShellExecute is what lets a document path, rather than an executable, be
                    // started; on .NET Core its default is false.
                    System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo(fileName)
                    {
                        UseShellExecute = true
                    });
                    return true;
                }
                catch (Exception)
                {
                    if (Globals.s_batchMode)
                    {
                        Console.WriteLine(TorroTec.TorroTec_Resources.Resources.MicrosoftExcelMustBeInstalledOnThisComputerInOrderToUseExcelFeatures);
                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show(TorroTec.TorroTec_Resources.Resources.MicrosoftExcelMustBeInstalledOnThisComputerInOrderToUseExcelFeatures, TorroTec.Properties.Resources.NonTranslatedResources.Excel, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly);
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Lays out column charts for the recordset: one vertical graph per positive entry of
        /// verticalGraphYFieldNums and, for each horizontal type, one graph per record. Index 0 of
        /// each array is not used, so the loops start at 1. copyCurrentGraph returns at once
        /// without charts; both returns give true.
        /// </summary>
        public static bool ExcelCreateCharts(OfficeOpenXml.ExcelWorksheet excelWorksheet, int recordsetStartRow, bool copyCurrentGraph, int recordsetStartColumn, int outputStartRow, int outputStartColumn, int numberOfGraphRecords, int verticalGraphXFieldNum, int[] verticalGraphYFieldNums, int[] horizontalGraphYStartFieldNums, int[] horizontalGraphYNumFields, int[] horizontalGraphChartTitleFieldNums)
        {
            if (copyCurrentGraph)
            {
                return true;
            }

            // Vertical graphs
            int count = 0;
            // A zero or negative field number marks a slot with no graph.
            for (int verticalGraphYFieldNum = 1; verticalGraphYFieldNum < (verticalGraphYFieldNums).Length; verticalGraphYFieldNum += 1)
            {
                if (verticalGraphYFieldNums[verticalGraphYFieldNum] > 0)
                {
                    CreateGraph(excelWorksheet, verticalGraphYFieldNum, ref count, numberOfGraphRecords, horizontalGraphType: 0, recordsetStartRow, recordsetStartColumn, outputStartRow, outputStartColumn, isVerticalGraph: true, verticalGraphYFieldNums, horizontalGraphYStartFieldNums, horizontalGraphYNumFields, horizontalGraphChartTitleFieldNums, verticalGraphXFieldNum);
                }
            }

            // Horizontal graphs
            count = 0;
            // count restarts so horizontal graphs fill their own grid, which CreateGraph offsets
            // to the right of the vertical ones; it is not reset between types, so later types
            // continue the same grid.
            for (int horizontalGraphType = 1; horizontalGraphType < (horizontalGraphYStartFieldNums).Length; horizontalGraphType += 1)
            {
                // graphNum is the 1-based record number; record n sits n rows below the table's
                // heading row.
                for (int horizontalGraphNum = 1; horizontalGraphNum <= numberOfGraphRecords; horizontalGraphNum += 1)
                {
                    CreateGraph(excelWorksheet, horizontalGraphNum, ref count, numberOfGraphRecords, horizontalGraphType, recordsetStartRow, recordsetStartColumn, outputStartRow, outputStartColumn, isVerticalGraph: false, verticalGraphYFieldNums, horizontalGraphYStartFieldNums, horizontalGraphYNumFields, horizontalGraphChartTitleFieldNums, verticalGraphXFieldNum);
                }
            }

            return true;
        }

        /// <summary>
        /// Builds one 250 by 200 clustered column chart when its Y values add up to more than zero.
        /// Field numbers are 1-based offsets from recordsetStartColumn, and recordsetStartRow is
        /// the heading row. A vertical graph plots one field down all records against the X field;
        /// a horizontal graph plots a run of fields across one record against their headings.
        /// graphCount counts charts actually placed and fixes each one's slot in a three-wide grid.
        /// </summary>
        private static void CreateGraph(OfficeOpenXml.ExcelWorksheet excelWorksheet, int graphNum, ref int graphCount, int numberOfGraphRecords, int horizontalGraphType, int recordsetStartRow, int recordsetStartColumn, int outputStartRow, int outputStartColumn, bool isVerticalGraph, int[] verticalGraphYFieldNums, int[] horizontalGraphYStartFieldNums, int[] horizontalGraphYNumFields, int[] horizontalGraphChartTitleFieldNums, int verticalGraphXFieldNum)
        {
            int firstYField, lastYField;
            int columnXField, columnFirstY, columnTableStart;
            int rowFirstRow, rowLastRow, rowYField, rowTableStart;
            OfficeOpenXml.ExcelRange yValues, xValues;
            columnFirstY = 0;
            columnTableStart = recordsetStartColumn;
            rowYField = 0;
            rowTableStart = recordsetStartRow;
            if (isVerticalGraph)
            {
                // Example: table start column 2 and field 3 give sheet column 4; with heading row
                // 10 and 5 records the values lie in rows 11 to 15.
                columnXField = columnTableStart + verticalGraphXFieldNum - 1;
                columnFirstY = columnTableStart + verticalGraphYFieldNums[graphNum] - 1;
                rowLastRow = rowTableStart + numberOfGraphRecords;
                rowFirstRow = rowTableStart + 1;
                yValues = excelWorksheet.Cells[rowFirstRow, columnFirstY, rowLastRow, columnFirstY];
                xValues = excelWorksheet.Cells[rowFirstRow, columnXField, rowLastRow, columnXField];
            }
            else
            {
                // Example: table start column 2, start field 5 and 3 fields give columns 6 to 8 of
                // record graphNum's row, with X labels from the same columns of the heading row.
                rowYField = rowTableStart + graphNum;
                firstYField = columnTableStart + horizontalGraphYStartFieldNums[horizontalGraphType] - 1;
                lastYField = firstYField + horizontalGraphYNumFields[horizontalGraphType] - 1;
                yValues = excelWorksheet.Cells[rowYField, firstYField, rowYField, lastYField];
                xValues = excelWorksheet.Cells[rowTableStart, firstYField, rowTableStart, lastYField];
            }

            // Values that are null or do not parse as float are skipped, so a series of blanks or
            // text totals 0.
            float yTotal = 0;
            // A multi-cell range returns a 2-D array; a single cell returns its value directly and
            // is handled by the else branch.
            if (yValues.Value is object[,] arr)
            {
                var rows = arr.GetUpperBound(0);
                var cols = arr.GetUpperBound(1);
                for (int i = arr.GetLowerBound(0); i <= rows; i++)
                {
                    for (int j = arr.GetLowerBound(1); j <= cols; j++)
                    {
                        var o = arr[i, j];
                        if (o != null && float.TryParse(o.ToString(), out float num))
                        {
                            yTotal += num;
                        }
                    }
                }
            }
            else if (yValues.Value != null && float.TryParse(yValues.Value.ToString(), out float num))
            {
                yTotal = num;
            }

            // A chart with no positive total is not drawn and does not advance graphCount, so the
            // grid has no gaps.
            if (yTotal > 0)
            {
                // Width/height of each graph box
                int width = 250;
                int height = 200;

                graphCount = graphCount + 1;

                // Pixel offsets for SetPosition: e.g. outputStartRow 20 gives top 300, and
                // outputStartColumn 2 gives left 100.
                int top = outputStartRow * 15;
                int left;
                if (isVerticalGraph)
                {
                    left = outputStartColumn * 50;
                }
                else
                {
                    // Horizontal graphs start 850 pixels further right: three chart widths plus
                    // 100.
                    left = (outputStartColumn * 50) + (width * 3) + 100;
                }

                // Three charts per row: graphCount 1 to 3 sit at left + 0, 250 and 500, and
                // graphCount 4 returns to left + 0 one chart height (200) lower.
                int leftAdjusted = left + ((graphCount - 1) % 3 * width);
                int topAdjusted = top + ((graphCount - 1) / 3 * height);

                var chart = excelWorksheet.Drawings.AddChart("Graph " + graphNum, OfficeOpenXml.Drawing.Chart.eChartType.ColumnClustered);
                
                // SetPosition takes the top offset first, then the left.
                chart.SetPosition(topAdjusted, leftAdjusted);
                chart.SetSize(width, height);
                chart.Series.Add(yValues, xValues);
                // The title is cleared here and set below from the sheet, falling back to the
                // Blank resource in brackets.
                chart.Title.Text = string.Empty;
                chart.Legend.Remove();
                // The Y axis is pinned at zero so bars are measured from zero.
                chart.YAxis.MinValue = 0;

                if (isVerticalGraph)
                {
                    // Vertical graphs have the antibiotic name as the column heading at the top
                    var label = excelWorksheet.Cells[rowTableStart, columnFirstY].Value;
                    var caption = TorroTec.DatabaseHelper.NullSafeString(label);
                    chart.Title.Text = string.IsNullOrEmpty(caption) ? "(" + TorroTec.TorroTec_Resources.Resources.Blank + ")" : caption;
                }
                else
                {
                    // Horizontal graphs have the antibiotic name as a record value
                    var label = excelWorksheet.Cells[rowYField, recordsetStartColumn + horizontalGraphChartTitleFieldNums[1] - 1].Value;
                    // Only element 1 of horizontalGraphChartTitleFieldNums is read, so every
                    // horizontal type takes its title from the same field of the record's row.
                    var caption = TorroTec.DatabaseHelper.NullSafeString(label);
                    chart.Title.Text = string.IsNullOrEmpty(caption) ? "(" + TorroTec.TorroTec_Resources.Resources.Blank + ")" : caption;
                }
            }
        }

        /// <summary>
        /// Writes the optional report heading, the column headings and the reader's records, then
        /// removes columns for fields not exported and formats the data. The exported fields,
        /// packed into indexes 1..n, are returned through TheExcelDatabaseFields. For scatterplot
        /// studies nothing beyond the optional heading is written. Returns true on every path.
        /// </summary>
        public static bool ExcelSaveRecordsetToWorksheet(OfficeOpenXml.ExcelWorksheet worksheet, System.Data.SQLite.SQLiteDataReader reader, long rowCount, ref int outputFirstRow, ref int outputFirstColumn, bool includeHeading, TorroTec.DataField[] TheDatabaseFields, DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo, bool[] TheColumnHasData, ref int analysisPart, string organism, float perctR, float perctI, float perctSDD, float perctS, float perctUnk, float perctNonSusc, string[] profileAbxHeadings, int numIsolates, int graphtTot, int regressTot, float beta0, float beta1, float regressionR, ref bool diskDataFound, ref bool micDataFound, ref bool micHalfDilutionsFound, ref TorroTec.DataField[] TheExcelDatabaseFields, ref int recordsetStartRow, ref int recordsetEndRow, ref int recordsetStartColumn, ref int recordsetEndColumn, bool formatForAMASS)
        {
            int excelColsUsed;
            bool yesExport;
            int col = 0;
            int row = 0;
            string tempColExport = string.Empty;
            // The AMASS sheet has no heading: its column names stand on the caller's first row
            row = formatForAMASS ? outputFirstRow : 0;
            // row is passed by ref, so the table starts after whatever the heading wrote, plus one
            // row.
            if (includeHeading & !formatForAMASS)
            {
                string analysisInfo = string.Empty;
                modReports.ExcelOutputHeading(ref worksheet, ref row, ref analysisPart, ref organism, ref perctR, ref perctI, ref perctSDD, ref perctS, ref perctUnk, ref perctNonSusc, ref profileAbxHeadings, ref numIsolates, ref graphtTot, ref regressTot, ref beta0, ref beta1, ref regressionR, ref analysisInfo);
                row += 1;
            }

            var analysisStudy = Globals.Analysis.Study;
            if ((analysisStudy != AnalysisStudyTypes.ScatterplotSameTestMethod) & (analysisStudy != AnalysisStudyTypes.ScatterplotDifferentTestMethod))
            {
                // Arrays are sized FieldCount + 1 so index 0 stays unused and indexes match the
                // 1-based field loop.
                TheExcelDatabaseFields = new TorroTec.DataField[reader.FieldCount + 1];
                int endField = TheExcelDatabaseFields.Length - 1;
                var tempOtherInfo = new DataFieldOtherInfo[reader.FieldCount + 1];
                excelColsUsed = 0;
                var includeFields = new bool[reader.FieldCount + 1];

                // For AMASS, antibiotic fields are kept only for the first field of each
                // five-character name prefix, and other fields only when they are one of these
                // four common fields.
                var antibioticFieldPrefixesUsed = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
                var amassFieldsToInclude = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase) { TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Hidden.SpecimenTypeNumeric, TorroTec.CommonFields.Microbiology.Organism };

                // Each field index here also names its reader column in the delete loop below, so
                // TheDatabaseFields must follow the reader's column order.
                for (int dbField = 1, loopTo1 = TheDatabaseFields.Length - 1; dbField <= loopTo1; dbField++)
                {
                    switch (Globals.Analysis.Study)
                    {
                        case AnalysisStudyTypes.RIS:
                        case var @case when @case == AnalysisStudyTypes.ISOLATESBYSPECIMENTYPE:
                        case var case1 when case1 == AnalysisStudyTypes.ANTIBIOTICSUSCEPTIBILITY:
                            {
                                // Some antibiotics have all blanks - only include those with data
                                bool checkForData = true;
                                bool includeDisk = true;
                                bool includeMic = true;
                                string mic1 = string.Empty;
                                string mic2 = string.Empty;
                                // For these studies RisZoneMICOutputDisplay decides tempColExport
                                // and updates the disk and MIC found flags by ref.
                                modReports.RisZoneMICOutputDisplay(
                                    ref TheDatabaseFields[dbField].dbName,
                                    ref TheColumnHasData[dbField],
                                    ref checkForData,
                                    ref includeDisk,
                                    ref includeMic,
                                    ref diskDataFound,
                                    ref micDataFound,
                                    ref micHalfDilutionsFound,
                                    ref mic1,
                                    ref mic2,
                                    ref tempColExport);
                            }

                            break;

                        default:
                            {
                                tempColExport = TheDatabaseFieldsOtherInfo[dbField].ColumnExportStatus;
                                break;
                            }
                    }

                    // A null status counts as "" and falls to default, which exports the field.
                    switch (tempColExport ?? "")
                    {
                        case "NO_EXPORT":
                            {
                                yesExport = false;
                                break;
                            }

                        case "EXPORT":
                            {
                                yesExport = true;
                                break;
                            }

                        case "EXPORTABLE":
                            {
                                // EXPORTABLE columns are exported only when TheColumnHasData says
                                // the column holds data.
                                yesExport = TheColumnHasData[dbField];
                                break;
                            }

                        default:
                            {
                                yesExport = true;
                                break;
                            }
                    }

                    if (yesExport)
                    {
                        if (formatForAMASS)
                        {
                            if (TorroTec.Misc.IsAntibioticField(TheDatabaseFields[dbField].dbName))
                            {
                                // Example: two fields whose names share their first five
                                // characters give one AMASS column; the second is skipped, and
                                // CopyDataHeadingToWorksheet uses the same five characters as the
                                // heading.
                                string antibioticFieldPrefix = TheDatabaseFields[dbField].dbName.Substring(0, 5);
                                if (antibioticFieldPrefixesUsed.Contains(antibioticFieldPrefix))
                                {
                                    continue;
                                }

                                antibioticFieldPrefixesUsed.Add(antibioticFieldPrefix);
                            }
                            else
                            {
                                if (!amassFieldsToInclude.Contains(TheDatabaseFields[dbField].dbName))
                                {
                                    continue;
                                }
                            }
                        }

                        excelColsUsed += 1; // count of Excel database fields

                        // The guard covers TheDatabaseFields holding more entries than the reader
                        // has columns; such fields still enter the field list below.
                        if (dbField < includeFields.Length)
                        {
                            includeFields[dbField] = true;
                        }

                        // Included fields are packed to the front, so slot excelColsUsed describes
                        // the table's excelColsUsed-th column.
                        TheExcelDatabaseFields[excelColsUsed] = TheDatabaseFields[dbField]; // Excel database fields
                        tempOtherInfo[excelColsUsed] = TheDatabaseFieldsOtherInfo[dbField]; // other info
                    }
                } // dbField

                // Trimmed to the used slots; endField becomes the table's column count.
                Array.Resize(ref TheExcelDatabaseFields, excelColsUsed + 1);
                endField = excelColsUsed;

                // Output heading row
                CopyDataHeadingToWorksheet(worksheet, ref col, ref row, TheExcelDatabaseFields, formatForAMASS);
                // CopyDataHeadingToWorksheet sets col (1 for AMASS, 2 otherwise); data starts on
                // the next row.
                row += 1;

                // Every reader column is written without headings from outputFirstColumn; excluded
                // ones are removed below.
                var dataRange = worksheet.Cells[row, outputFirstColumn].LoadFromDataReader(reader, false);
                int lastDataRow = row + dataRange.Rows - 1;

                // Column 1 receives the reader's first column; clearing its values keeps it empty.
                worksheet.Cells[row, 1, lastDataRow, 1].Value = null;

                // (A reader without rows leaves no cells to move.)
                if (lastDataRow >= row)
                { 
                    // Deletes run from the right-most column leftwards, so each shift-left does
                    // not move columns still waiting to be checked. The reader's first column
                    // (the row index, which the field list leaves out) lands in the cleared
                    // column 1, so field dataFieldCounter is column dataFieldCounter + 1; the AMASS
                    // sheet, whose headings start in column 1, loses that column too.
                    for (int dataFieldCounter = includeFields.Length - 1; dataFieldCounter >= (formatForAMASS ? 0 : 1); dataFieldCounter--)
                    {
                        if (!includeFields[dataFieldCounter])
                        {
                            // The sheet column holding the field: with outputFirstColumn 1, field
                            // 3 sits in column 4.
                            int columnFirstRow = outputFirstColumn + dataFieldCounter;
                            // EPPlus 4.5 has no range delete with shift-left: the cells to the right move one column left and the last column is cleared.
                            int lastDataColumn = dataRange.End.Column;
                            // Example: data in columns 1 to 8 with field 3 excluded copies columns
                            // 5 to 8 onto 4 to 7, then column 8 is cleared.
                            if (columnFirstRow < lastDataColumn)
                                worksheet.Cells[row, columnFirstRow + 1, lastDataRow, lastDataColumn].Copy(worksheet.Cells[row, columnFirstRow]);
                            worksheet.Cells[row, lastDataColumn, lastDataRow, lastDataColumn].Clear();
                        }
                    }
                }

                // Formatting needs at least one exported field and at least one data row.
                if (endField > 0 && lastDataRow >= row)
                {                    
                    // col is the first table column set by CopyDataHeadingToWorksheet, and
                    // endField columns follow it.
                    var recordRange = worksheet.Cells[row, col, lastDataRow, col + endField - 1];
                    recordRange.Style.Font.Size = 8;
                    recordRange.Style.Font.Name = "Aptos Narrow";

                    for (var r = row; r <= lastDataRow; r++)
                    {
                        for (var c = col; c <= col + endField - 1; c++)
                        {
                            var dateCell = worksheet.Cells[r, c];
                            object value = dateCell.Value;
                            // DBNull values and empty strings become truly empty cells.
                            if (value == null || (value is DBNull) || (value is string && (string)value == string.Empty))
                            {
                                dateCell.Value = null;
                            }

                            // Column col holds field 1, so fi maps a sheet column back to its
                            // TheExcelDatabaseFields entry.
                            int fi = c - col + 1;
                            if (fi >= 1 && fi <= TheExcelDatabaseFields.Length - 1)
                            {
                                var dbType = TheExcelDatabaseFields[fi].dbType ?? string.Empty;
                                // Floating types show one decimal with thousands separators, e.g.
                                // 1234.56 as 1,234.6; integer types show e.g. 12345 as 12,345.
                                if ((dbType) == (TorroTec.FieldTypes.Numeric) || (dbType) == (TorroTec.FieldTypes.Double_) || (dbType) == (TorroTec.FieldTypes.Single_))
                                {
                                    dateCell.Style.Numberformat.Format = "#,##0.0";
                                }
                                else if ((dbType) == (TorroTec.FieldTypes.Integer_) || (dbType) == (TorroTec.FieldTypes.Long_))
                                {
                                    dateCell.Style.Numberformat.Format = "#,##0";
                                }
                                else if ((dbType) == (TorroTec.FieldTypes.Date_))
                                {
                                    // Empty date cells get no date format.
                                    if (dateCell.Value != null)
                                    {
                                        dateCell.Style.Numberformat.Format = "mm-dd-yy";
                                    }
                                }
                                else
                                {
                                    // Every other type is given the text format "@".
                                    dateCell.Style.Numberformat.Format = "@";
                                }
                            }
                        }
                    }

                    // With the heading's thick top and bottom edges, these three borders close a
                    // thick frame around the table.
                    worksheet.Cells[row, col, lastDataRow, col].Style.Border.Left.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick;
                    worksheet.Cells[row, col + endField - 1, lastDataRow, col + endField - 1].Style.Border.Right.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick;
                    worksheet.Cells[lastDataRow, col, lastDataRow, col + endField - 1].Style.Border.Bottom.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick;

                    if (!formatForAMASS)
                    {
                        // Widths are fitted over the heading and data rows together; AMASS sheets
                        // keep default widths.
                        worksheet.Cells[row - 1, col, lastDataRow, col + endField - 1].AutoFitColumns(); // optimal cell width
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Sets the table's first column (1 for AMASS, 2 otherwise, with a narrow empty column 1)
        /// and writes one heading per exported field on currentRow. Non-AMASS headings are bold,
        /// small, centred and text-formatted on a light yellow fill inside a thick frame; AMASS
        /// headings are plain field names.
        /// </summary>
        private static void CopyDataHeadingToWorksheet(OfficeOpenXml.ExcelWorksheet worksheet, ref int tableFirstColumn, ref int currentRow, TorroTec.DataField[] excelDatabaseFields, bool formatForAMASS)
        {

            if (formatForAMASS)
            {
                tableFirstColumn = 1;
            }
            else
            {
                tableFirstColumn = 2;
                worksheet.Column(1).Width = 2;
            }

            // Index 0 is unused, so endField is the number of headings.
            int endField = (excelDatabaseFields).Length - 1;
            if (!formatForAMASS && endField > 0)
            {
                var headerRange = worksheet.Cells[currentRow, tableFirstColumn, currentRow, tableFirstColumn + endField - 1];
                headerRange.Style.Font.Bold = true;
                headerRange.Style.Font.Size = 8;
                headerRange.Style.Font.Name = "Aptos Narrow";
                headerRange.Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;
                headerRange.Style.Fill.BackgroundColor.SetColor(System.Drawing.Color.LightYellow);
                headerRange.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                headerRange.Style.Numberformat.Format = "@";

                worksheet.Cells[currentRow, tableFirstColumn, currentRow, tableFirstColumn].Style.Border.Left.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick;
                worksheet.Cells[currentRow, tableFirstColumn + endField - 1, currentRow, tableFirstColumn + endField - 1].Style.Border.Right.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick;
                headerRange.Style.Border.Top.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick;
                headerRange.Style.Border.Bottom.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick;
            }

            for (int dbField = 1; dbField <= excelDatabaseFields.Length - 1; dbField++)
            {
                string headingName;

                if (formatForAMASS)
                {
                    headingName = excelDatabaseFields[dbField].dbName;
                    if (TorroTec.Misc.IsAntibioticField(headingName))
                    {
                        // Antibiotic fields are cut to their first five characters, the same
                        // prefix used to drop duplicates.
                        headingName = headingName.Substring(0, 5);
                    }
                }
                else if (!string.IsNullOrEmpty(excelDatabaseFields[dbField].Description))
                {
                    // Carriage returns are replaced by spaces so each heading stays on one line.
                    headingName = TorroTec.DynamicTranslator.DataField(excelDatabaseFields[dbField].Description).Replace("\r", " ");
                }
                else
                {
                    // Reached when Description is null or empty, so the heading is just " - "
                    // followed by the Description resource text.
                    headingName = excelDatabaseFields[dbField].Description + " - " + TorroTec.TorroTec_Resources.Resources.Description;
                }

                // Field n goes to column tableFirstColumn + n - 1, the same column the data writer
                // formats for that field.
                worksheet.Cells[currentRow, tableFirstColumn + dbField - 1].Value = headingName;
            }
        }
    }
}
