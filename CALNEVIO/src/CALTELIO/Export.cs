namespace CALNEVIO.CALTELIO
{
    #region NameSpaces

    using Microsoft.VisualBasic;
    using Globals = global::CALNEVIO.Globals; // Microsoft.VisualBasic has a Globals too

    using System;
    using System.Collections.Generic;
    using System.Data.SQLite;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Reflection;
    using System.Windows.Forms;

    using DocumentFormat.OpenXml;
    using DocumentFormat.OpenXml.Packaging;
    using DocumentFormat.OpenXml.Spreadsheet;

    using TorroTec;
    using TorroTec_Resources = global::TorroTec.TorroTec_Resources;

    #endregion

    class Export
    {
        #region Global Fields

        private const string EgaspMacroName = "WHO-EGASP.mcr";
        private const string OutputTemplateDataEntrySheetName = "Data Entry";

        /// <summary>
        /// This maps each temporary-table column name to its column letter in the template's
        /// data-entry sheet. The order of the entries does not matter, because they are sorted by
        /// column when cells are written. Column letters must not repeat.
        /// </summary>
        private static readonly List<Tuple<string, string>> s_excelColumnMap = new List<Tuple<string, string>>(86)
                                                                               {
                                                                                   new Tuple<string, string>("id_labo", "G"),
                                                                                   new Tuple<string, string>("id_site", "B"),
                                                                                   new Tuple<string, string>("pt_id", "H"),
                                                                                   new Tuple<string, string>("egasp_id", "J"),
                                                                                   new Tuple<string, string>("repeat", "I"),
                                                                                   new Tuple<string, string>("date_c", "F"),
                                                                                   new Tuple<string, string>("anat", "K"),
                                                                                   new Tuple<string, string>("sex", "L"),
                                                                                   new Tuple<string, string>("giden", "M"),
                                                                                   new Tuple<string, string>("age", "N"),
                                                                                   new Tuple<string, string>("ethnic", "O"),
                                                                                   new Tuple<string, string>("disur", "P"),
                                                                                   new Tuple<string, string>("disvg", "Q"),
                                                                                   new Tuple<string, string>("disan", "R"),
                                                                                   new Tuple<string, string>("disor", "T"),
                                                                                   new Tuple<string, string>("disns", "S"),
                                                                                   new Tuple<string, string>("painsex", "U"),
                                                                                   new Tuple<string, string>("painabd", "V"),
                                                                                   new Tuple<string, string>("paintest", "W"),
                                                                                   new Tuple<string, string>("painur", "X"),
                                                                                   new Tuple<string, string>("painrec", "Y"),
                                                                                   new Tuple<string, string>("tenesmo", "Z"),
                                                                                   new Tuple<string, string>("arbleed", "AA"),
                                                                                   new Tuple<string, string>("soart", "AB"),
                                                                                   new Tuple<string, string>("sympoth", "AC"),
                                                                                   new Tuple<string, string>("symp_spc", "AD"),
                                                                                   new Tuple<string, string>("diag", "AE"),
                                                                                   new Tuple<string, string>("othdiag", "AF"),
                                                                                   new Tuple<string, string>("trmt1", "AG"),
                                                                                   new Tuple<string, string>("trmt1_oth", "AH"),
                                                                                   new Tuple<string, string>("trmt2", "AI"),
                                                                                   new Tuple<string, string>("trmt2_oth", "AJ"),
                                                                                   new Tuple<string, string>("trmtout", "AK"),
                                                                                   new Tuple<string, string>("fuvis", "AL"),
                                                                                   new Tuple<string, string>("toc", "AM"),
                                                                                   new Tuple<string, string>("toc2", "AN"),
                                                                                   new Tuple<string, string>("antibiot", "AP"),
                                                                                   new Tuple<string, string>("antibiot_spc", "AQ"),
                                                                                   new Tuple<string, string>("travel", "AR"),
                                                                                   new Tuple<string, string>("sexwith", "AS"),
                                                                                   new Tuple<string, string>("part_n", "AT"),
                                                                                   new Tuple<string, string>("ethnic2", "AU"),
                                                                                   new Tuple<string, string>("eth2spc", "AV"),
                                                                                   new Tuple<string, string>("vag", "AW"),
                                                                                   new Tuple<string, string>("anal1", "AX"),
                                                                                   new Tuple<string, string>("anal2", "AY"),
                                                                                   new Tuple<string, string>("anal3", "AZ"),
                                                                                   new Tuple<string, string>("oral1", "BA"),
                                                                                   new Tuple<string, string>("oral2", "BB"),
                                                                                   new Tuple<string, string>("oral3", "BC"),
                                                                                   new Tuple<string, string>("sti", "BD"),
                                                                                   new Tuple<string, string>("guld", "BE"),
                                                                                   new Tuple<string, string>("gwar", "BF"),
                                                                                   new Tuple<string, string>("chla", "BG"),
                                                                                   new Tuple<string, string>("mgn", "BI"),
                                                                                   new Tuple<string, string>("hsv", "BH"),
                                                                                   new Tuple<string, string>("hiv", "BJ"),
                                                                                   new Tuple<string, string>("lgv", "BK"),
                                                                                   new Tuple<string, string>("syph", "BL"),
                                                                                   new Tuple<string, string>("trich", "BM"),
                                                                                   new Tuple<string, string>("stioth", "BN"),
                                                                                   new Tuple<string, string>("stioth_spc", "BO"),
                                                                                   new Tuple<string, string>("date_r", "BP"),
                                                                                   new Tuple<string, string>("date_gram", "BQ"),
                                                                                   new Tuple<string, string>("gram", "BR"),
                                                                                   new Tuple<string, string>("specqual", "BS"),
                                                                                   new Tuple<string, string>("date_cult", "BT"),
                                                                                   new Tuple<string, string>("cult", "BU"),
                                                                                   new Tuple<string, string>("specqual2", "BV"),
                                                                                   new Tuple<string, string>("date_ast", "BW"),
                                                                                   new Tuple<string, string>("retest", "BX"),
                                                                                   new Tuple<string, string>("date_conf", "BY"),
                                                                                   new Tuple<string, string>("naat_ng", "CM"),
                                                                                   new Tuple<string, string>("cfm", "CB"),
                                                                                   new Tuple<string, string>("cfm_1", "CC"),
                                                                                   new Tuple<string, string>("cro", "CD"),
                                                                                   new Tuple<string, string>("cro_1", "CE"),
                                                                                   new Tuple<string, string>("azm", "BZ"),
                                                                                   new Tuple<string, string>("azm_1", "CA"),
                                                                                   new Tuple<string, string>("gen", "CF"),
                                                                                   new Tuple<string, string>("gen_1", "CG"),
                                                                                   new Tuple<string, string>("cip", "CH"),
                                                                                   new Tuple<string, string>("atb_oth", "CI"),
                                                                                   new Tuple<string, string>("atb_oth_mic", "CJ"),
                                                                                   new Tuple<string, string>("atb_oth1", "CK"),
                                                                                   new Tuple<string, string>("atb_oth1_mic", "CL")
                                                                               };

        #endregion

        #region Global Subs/Functions

        public event ConsistencyCheckFailureEventHandler ConsistencyCheckFailure;

        public delegate void ConsistencyCheckFailureEventHandler(string fieldName, string message, string patientID, string sampleID);

        /// <summary>
        /// A template is accepted when it is a valid Excel document and contains a sheet named
        /// exactly as the data-entry sheet.
        /// </summary>
        public static bool CheckExcelInputTemplate(string excelInputFile)
        {
            return NewExcelLibrary.IsValidExcelDocument(excelInputFile) && NewExcelLibrary.GetSheetNames(excelInputFile).Contains(OutputTemplateDataEntrySheetName);
        }

        public static event ReportSummaryProgressMessageEventHandler ReportSummaryProgressMessage;

        public delegate void ReportSummaryProgressMessageEventHandler(string message);

        public static void ExportToEGASP(TorroTec.FileNameInfo[] inputFiles, DateTime startDate, DateTime endDate, string egaspExcelTemplatePath, string egaspExcelTemplateFileName, string reportFilePath,
                                         string reportFileName, bool generateReport = true)
        {
            #region Run the EGASP Macro

            // The analysis output goes to a uniquely named SQLite file in the temporary folder.
            // Registering it as a temp file lets it be tracked with the other temporary files.
            string tempOutputFileName = $"{Guid.NewGuid()}.sqlite";

            FileHelper.AddTempFile(tempOutputFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);

            AnalysisExportFiles outputFile = new AnalysisExportFiles
                                             {
                                                 OutputFileFormat = DataFileFormats.SQLite,
                                                 FirstExportFilePath = Globals.TemporaryFilesPath,
                                                 FirstExportFileName = tempOutputFileName,
                                                 SecondExportFileName = string.Empty,
                                                 SecondExportFilePath = string.Empty
                                             };

            // The copied isolate listing lives in its own temporary database. The report step
            // later opens this same file name.
            string tempSummaryReportName = $"{Guid.NewGuid()}.sqlite";

            FileHelper.AddTempFile(tempSummaryReportName, Globals.s_tempFiles, Globals.TemporaryFilesPath);

            #endregion

            // The spreadsheet is only filled, and the report made, when the analysis actually
            // produced its output file: without it the summary database the report reads is never
            // created (no isolate of the programme in the period).
            bool analysisProducedOutput = RunAnalysis(inputFiles, startDate, endDate, outputFile);
            if (analysisProducedOutput)
            {
                #region Populate the Egasp excel

                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(outputFile.FirstExportFilePath + outputFile.FirstExportFileName, false)))
                {
                    connection.Open();

                    using (SQLiteCommand analysisOutputCommand = new SQLiteCommand($"SELECT * FROM [1 - {TorroTec_Resources.Resources.IsolateListing}]", connection))
                    {
                        using (SQLiteDataReader analysisOutputReader = analysisOutputCommand.ExecuteReader())
                        {
                            Dictionary<string, int> analysisOutputDataFields = new Dictionary<string, int>();

                            for (int i = 0,
                                     loopTo = analysisOutputReader.FieldCount - 1;
                                 i <= loopTo;
                                 i++)
                            {
                                string fieldName = analysisOutputReader.GetName(i);

                                // Add throws if the isolate listing has two columns with the same
                                // name.
                                analysisOutputDataFields.Add(fieldName, i);
                            }

                            // The temporary database is created before it is opened, so
                            // CreateDatabaseFromRecords has a file in which to build its table.
                            SQLite_Database.CreateDatabase(Globals.TemporaryFilesPath + tempSummaryReportName);

                            using var egaspTempConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + tempSummaryReportName, false));
                            egaspTempConnection.Open();

                            CreateDatabaseFromRecords(egaspTempConnection, analysisOutputReader, analysisOutputDataFields);

                            using SpreadsheetDocument templateFile = SpreadsheetDocument.Open(egaspExcelTemplatePath + egaspExcelTemplateFileName, true);

                            // First throws if the template has no data-entry sheet.
                            // CheckExcelInputTemplate is meant to test for that sheet beforehand.
                            Sheet desiredInputSheet = templateFile.WorkbookPart.Workbook.Sheets.Cast<Sheet>().First(s => s.Name == OutputTemplateDataEntrySheetName);
                            SheetData sheetData = ((WorksheetPart)templateFile.WorkbookPart.GetPartById(desiredInputSheet.Id)).Worksheet.Descendants<SheetData>().First();

                            // New rows are appended below the last row already in the sheet. If
                            // the sheet has no rows, Last throws.
                            uint rowNumber = sheetData.Descendants<Row>().Last().RowIndex;

                            using (SQLiteCommand egaspTempCommand = new SQLiteCommand($"SELECT * FROM [{Constants.s_tableName}]", egaspTempConnection))
                            {
                                using (var egaspTempReader = egaspTempCommand.ExecuteReader())
                                {
                                    while (egaspTempReader.Read())
                                    {
                                        Row row = new Row();
                                        rowNumber = rowNumber + 1;
                                        row.RowIndex = rowNumber;

                                        // Cells are appended in column order, A before B before
                                        // AA, because Excel expects the cells in a row to be
                                        // ordered by column. The map itself is not in column
                                        // order; for example, mgn comes before hsv but maps to a
                                        // later column.
                                        foreach (Tuple<string, string> column in s_excelColumnMap.OrderBy(fv => ExcelLibrary.GetExcelColumnNumber(fv.Item2)))
                                        {
                                            string dataValue = string.Empty;

                                            // The reader is indexed by name here. Every name in
                                            // s_excelColumnMap must therefore be a column of the
                                            // temporary table, that is, a property of Record.
                                            if (egaspTempReader[column.Item1] is DBNull)
                                            {
                                                dataValue = string.Empty;
                                            }
                                            else if (egaspTempReader[column.Item1].GetType() == typeof(string))
                                            {
                                                dataValue = egaspTempReader[column.Item1].NullSafeString();
                                            }
                                            else
                                            {
                                                // Any value that is neither NULL nor text is treated
                                                // as a date and written as yyyy-MM-dd. In this table
                                                // only the date columns are non-text.
                                                dataValue = egaspTempReader[column.Item1].NullSafeDate().ToInvarientString("yyyy-MM-dd");
                                            }

                                            //Check if the the value in the cell is numeric or not.

                                            Cell dataCell;

                                            // Text that looks numeric, such as an age or a MIC
                                            // value, becomes a Number cell. Anything else becomes
                                            // a text cell.
                                            if (Information.IsNumeric(dataValue))
                                            {
                                                dataCell = NewExcelLibrary.CreateCell(dataValue, CellValues.Number, false);
                                            }
                                            else
                                            {
                                                dataCell = NewExcelLibrary.CreateTextCell(dataValue, false);
                                            }

                                            // The cell reference combines the mapped column letter
                                            // with the new row index, for example "BZ" and 12 give
                                            // BZ12.
                                            dataCell.CellReference = new StringValue($"{column.Item2}{rowNumber}");
                                            row.Append(dataCell);
                                        }

                                        sheetData.Append(row);
                                    }
                                }
                            }

                            // Save changes to worksheet.
                            templateFile.WorkbookPart.Workbook.Save();
                        }
                    }
                }

                #endregion
            }

            #region Generate the in-depth Report

            // The report is skipped when the analysis was cancelled. It also needs the template
            // file to exist at its path.
            if (analysisProducedOutput && !Globals.CancelAnalysis && generateReport)
            {
                if (File.Exists($"{egaspExcelTemplatePath}{egaspExcelTemplateFileName}"))
                {
                    ReportSummaryProgressMessage?.Invoke($"{TorroTec_Resources.Resources.AutomatedReportGeneration} - {TorroTec_Resources.Resources.PleaseWait}");

                    DataCheckAndMonitoringReport.GenerateReport(tempSummaryReportName, reportFilePath, reportFileName);
                }
            }

            #endregion
        }

        private static bool RunAnalysis(TorroTec.FileNameInfo[] inputFiles, DateTime startDate, DateTime endDate, AnalysisExportFiles outputFileInfo)
        {
            // Index 0 of these arrays is left unused, and only index 1 is set.
            ReportComponent[] rptComponent = new ReportComponent[2];

            var rptComponentPresent = new bool[2];

            rptComponent[1].ComponentFilePath = Globals.ApplicationEGASP_MacroTemplatePath;
            rptComponent[1].ComponentFileName = EgaspMacroName;
            rptComponentPresent[1] = true;

            if (!Globals.CancelAnalysis)
            {
                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis,
                                                       ref Globals.s_analysisOptions,
                                                       ref Globals.s_analysisAlerts,
                                                       ref Globals.s_analysisExportFiles,
                                                       ref Globals.s_analysisClusterDetectionOptions);

                // This resets the cluster count left over from any earlier analysis before the
                // macro runs.
                Globals.s_saTScanClusterCount = 0;

                // Only index 1 holds a filter. It restricts the specimen date to the requested
                // range.
                var filterInfo = new TorroTec.Criteria[2];

                filterInfo[1] = new TorroTec.Criteria
                                {
                                    StartDate = startDate,
                                    EndDate = endDate,
                                    FieldName = TorroTec.CommonFields.Specimen.SpecimenDate,
                                    VariableFieldNumber = Array.FindIndex(Globals.s_labDataFields.Skip(1).ToArray(),
                                                                          f => (f.dbName ?? "") == (TorroTec.CommonFields.Specimen.SpecimenDate ?? "")) + 1
                                };

                string argfilterName = "QUICK_ANALYSIS";
                string argSummaryReportTemplatePath = Globals.ApplicationEGASP_MacroTemplatePath;
                string argSummaryReportTemplateName = EgaspMacroName;
                bool argSummaryReportPresent = false;
                bool argdefaultOutputFilePath = false;
                bool batchMode = true;
                OutputModes argOutputMode = OutputModes.File;
                string argfileFormat = string.Empty;

                modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref argfilterName, ref argSummaryReportTemplatePath, ref argSummaryReportTemplateName, ref argSummaryReportPresent, ref argfileFormat,
                                                               ref argdefaultOutputFilePath, ref batchMode, ref inputFiles, ref filterInfo, ref argOutputMode, ref outputFileInfo,
                                                               -1, false, -1, 20, 20);

                // Success is judged only by whether the export file exists once the macro has
                // returned.
                return File.Exists(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName);
            }

            return false;
        }

        private static void CreateDatabaseFromRecords(SQLiteConnection egaspTempConnection, SQLiteDataReader analysisOutputReader, Dictionary<string, int> analysisOutputDataFields)
        {
            // Each public property of Record becomes one column in the temporary table, in the
            // order GetProperties returns them.
            PropertyInfo[] lineListingFields = typeof(Record).GetProperties();
            // These names decide which Record properties get a Date column and a Date parameter.
            // They are matched without regard to case, so they must match the property names apart
            // from case.
            HashSet<string> datefields = new HashSet<string>(new[] { "date_ast", "date_c", "date_conf", "date_cult", "date_gram", "date_r" }, StringComparer.InvariantCultureIgnoreCase);

            // The list starts with one blank DataField, so real fields begin at index 1. Every
            // later use of this list either skips that entry or starts counting at 1, and the
            // offset has to stay in step with the parameter indexes.
            List<TorroTec.DataField> egaspDataFields = new List<TorroTec.DataField>(1)
                                                             {
                                                                 new TorroTec.DataField()
                                                             };

            foreach (PropertyInfo field in lineListingFields)
            {
                string columnName = field.Name;
                string dataType;

                if (datefields.Contains(columnName))
                {
                    dataType = TorroTec.FieldTypes.Date_;
                }
                else
                {
                    dataType = TorroTec.FieldTypes.Text;
                }

                egaspDataFields.Add(new TorroTec.DataField { dbName = columnName, dbType = dataType });
            }

            // Columns and "?" placeholders are built from the same list with the blank first entry
            // skipped. That keeps their count and order identical to the parameters added in the
            // loop below.
            string insertIntoSQLStatement = $"INSERT INTO [{Constants.s_tableName}] ({string.Join(", ", egaspDataFields.Skip(1).Select(d => $"[{d.dbName}]"))}) VALUES ({string.Join(", ", egaspDataFields.Skip(1).Select(d => "?"))})";

            {
                if (SQLite_Database.CreateSQLiteTableDef(egaspTempConnection, Constants.s_tableName, egaspDataFields.ToArray()))
                {
                    SQLiteTransaction transaction = egaspTempConnection.BeginTransaction();

                    using (SQLiteCommand egaspTempWriterCommand = new SQLiteCommand(insertIntoSQLStatement, egaspTempConnection))
                    {
                        // Parameters are added in the same order as the column names in the INSERT
                        // statement, starting at 1 to skip the blank first entry. Their position
                        // is what links each value to its column.
                        for (int j = 1, loopTo1 = egaspDataFields.Count - 1; j <= loopTo1; j++)
                        {
                            if (datefields.Contains(egaspDataFields[j].dbName))
                            {
                                egaspTempWriterCommand.Parameters.Add(new SQLiteParameter { DbType = DbType.Date });
                            }
                            else
                            {
                                egaspTempWriterCommand.Parameters.Add(new SQLiteParameter { DbType = DbType.String });
                            }
                        }

                        long currentRow = 0;

                        while (analysisOutputReader.Read())
                        {
                            // Record reads its values out of the current reader row, using the
                            // column-name-to-index map built by the caller.
                            Record analysisOutputRecord = new Record(analysisOutputReader, analysisOutputDataFields);

                            foreach (PropertyInfo field in lineListingFields)
                            {
                                // FindIndex searches the list including its blank first entry, so
                                // subtracting one turns the list position into the parameter
                                // position. For example, the field at list index 3 uses parameter
                                // 2.
                                int fieldIndex = egaspDataFields.FindIndex(f => (f.dbName ?? "") == (field.Name ?? "")) - 1;

                                if (datefields.Contains(field.Name))
                                {
                                    var theDate = field.GetValue(analysisOutputRecord).NullSafeDate();

                                    // A value that NullSafeDate turns into DateTime.MinValue is
                                    // stored as NULL, not as a real date.
                                    if (theDate != DateTime.MinValue)
                                    {
                                        egaspTempWriterCommand.Parameters[fieldIndex].Value = theDate;
                                    }
                                    else
                                    {
                                        egaspTempWriterCommand.Parameters[fieldIndex].Value = DBNull.Value;
                                    }
                                }
                                else
                                {
                                    string fieldValue = field.GetValue(analysisOutputRecord).NullSafeString();

                                    // Empty text is stored as NULL. When the sheet is filled
                                    // later, NULL comes back as an empty cell.
                                    if (string.IsNullOrEmpty(fieldValue))
                                    {
                                        egaspTempWriterCommand.Parameters[fieldIndex].Value = DBNull.Value;
                                    }
                                    else
                                    {
                                        egaspTempWriterCommand.Parameters[fieldIndex].Value = fieldValue;
                                    }
                                }
                            }

                            currentRow += egaspTempWriterCommand.ExecuteNonQuery();

                            // The transaction is committed and reopened every
                            // MaximumInsertTransactionRows inserted rows, so no single transaction
                            // grows without limit. currentRow counts the rows ExecuteNonQuery
                            // reports as affected.
                            if (currentRow % SQLite_Database.MaximumInsertTransactionRows == 0)
                            {
                                transaction.Commit();
                                transaction.Dispose();

                                transaction = egaspTempConnection.BeginTransaction();
                            }
                        }
                    }

                    // This commits whatever is left after the last full batch. When the reader
                    // returned no rows, it commits an empty transaction.
                    transaction.Commit();
                    transaction.Dispose();
                }
            }
        }

        #endregion
    }
}
