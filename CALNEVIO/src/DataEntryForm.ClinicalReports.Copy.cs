/*
 * Prints clinical reports for isolate records and picks the origin-type combo entry that matches
 * the current record's origin code. PrintReportsFromReader first builds a data-entry copy of the
 * global clinical report format, with each configured field index remapped to the open file's own
 * field number. It then chooses where records come from: the grid's selected rows (read from an
 * Access or SQLite file, or copied out of any other file into an in-memory SQLite table), the
 * reader's current row, or every row of the reader. Each record goes to
 * modReports.PrintClinicalReportFromReader together with by-ref copies of the form's field, drug
 * and breakpoint arrays, and those copies are written back to the form afterwards. SetOriginType
 * maps a one-letter origin code to the combo entry whose text equals the matching resource string.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using static TorroTec.dBASE_Library;
using static TorroTec.SQLite_Database;
using ListViewItem = System.Windows.Forms.ListViewItem;
using static TorroTec.TorroTec_Resources.Resources;
using String_Ext = TorroTec.String_Ext;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// Returns true when at least one report was added to printerData; otherwise it shows the
        /// "no isolates" message and returns false. Only PrintFormatOption 0 is handled, so any
        /// other value ends in that message. The reader is used only when the grid is hidden or
        /// when all isolates are printed; the grid path opens its own connection.
        /// </summary>
        private bool PrintReportsFromReader(IDataReader reader, PrintDataContainer printerData)
        {
            bool retValue = false;
            switch (PrintFormatOption)
            {
                case 0: // Clinical report
                    // The format starts from the global clinical report format. Its three field
                    // lists are then rebuilt so they hold field numbers of the data-entry file
                    // rather than indexes into s_labDataFields. The loops below read from
                    // Globals.s_clinicalReportFormat and write into this copy.
                    _dataEntryClinicalReportFormat = Globals.s_clinicalReportFormat;

                    // The arrays use VB-style 1-based numbering: a one-element array has UBound 0,
                    // so the list starts empty and slot 0 is never filled. Each matched field adds
                    // one slot.
                    _dataEntryClinicalReportFormat.DataFieldsClinical1 = new int[1];
                    _dataEntryClinicalReportFormat.DataFieldsClinical2 = new int[1];
                    _dataEntryClinicalReportFormat.DataFieldsResults = new int[1];

                    // Each entry i is an index into s_labDataFields, and the lookup uses that
                    // field's dbName. Example: the global list {0, 5, 9}, where lab field 5 maps
                    // to data-entry field 3 and lab field 9 gives no positive number, becomes {0,
                    // 3} in the copy.
                    for (int i = 1, loopTo = Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical1, 1); i <= loopTo; i++)
                    {
                        {
                            ref var withBlock = ref _dataEntryClinicalReportFormat;
                            // A property cannot be passed by ref, so the field array is copied
                            // into a local for the lookup and assigned back afterwards, in case
                            // the lookup replaced it.
                            var fieldsCopy = DataEntryFields;
                            int fieldNumber = modConfigurationRoutines.GetFieldNumberFromFieldName(ref fieldsCopy, Globals.s_labDataFields[Globals.s_clinicalReportFormat.DataFieldsClinical1[i]].dbName);
                            DataEntryFields = fieldsCopy;

                            // A result of zero or less is skipped, so the copy lists only fields
                            // that have a positive field number in the open file.
                            if (fieldNumber > 0)
                            {
                                // UBound + 1 is the current length, and the extra + 1 grows the
                                // array by one slot. The new field number is stored in that last
                                // slot.
                                System.Array.Resize(ref withBlock.DataFieldsClinical1, Information.UBound(withBlock.DataFieldsClinical1, 1) + 1 + 1);
                                withBlock.DataFieldsClinical1[Information.UBound(withBlock.DataFieldsClinical1, 1)] = fieldNumber;
                            }
                        }
                    }

                    // Same remapping for the second clinical field list.
                    for (int i = 1, loopTo1 = Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical2, 1); i <= loopTo1; i++)
                    {
                        {
                            ref var withBlock = ref _dataEntryClinicalReportFormat;
                            var fieldsCopy = DataEntryFields;
                            int fieldNumber = modConfigurationRoutines.GetFieldNumberFromFieldName(ref fieldsCopy, Globals.s_labDataFields[Globals.s_clinicalReportFormat.DataFieldsClinical2[i]].dbName);
                            DataEntryFields = fieldsCopy;

                            if (fieldNumber > 0)
                            {
                                System.Array.Resize(ref withBlock.DataFieldsClinical2, Information.UBound(withBlock.DataFieldsClinical2, 1) + 1 + 1);
                                withBlock.DataFieldsClinical2[Information.UBound(withBlock.DataFieldsClinical2, 1)] = fieldNumber;
                            }
                        }
                    }

                    // Same remapping for the results field list.
                    for (int i = 1, loopTo2 = Information.UBound(Globals.s_clinicalReportFormat.DataFieldsResults, 1); i <= loopTo2; i++)
                    {
                        {
                            ref var withBlock = ref _dataEntryClinicalReportFormat;
                            var fieldsCopy = DataEntryFields;
                            int fieldNumber = modConfigurationRoutines.GetFieldNumberFromFieldName(ref fieldsCopy, Globals.s_labDataFields[Globals.s_clinicalReportFormat.DataFieldsResults[i]].dbName);
                            DataEntryFields = fieldsCopy;

                            if (fieldNumber > 0)
                            {
                                System.Array.Resize(ref withBlock.DataFieldsResults, Information.UBound(withBlock.DataFieldsResults, 1) + 1 + 1);
                                withBlock.DataFieldsResults[Information.UBound(withBlock.DataFieldsResults, 1)] = fieldNumber;
                            }
                        }
                    }

                    // Option 0 prints only the chosen isolates: the grid's selected rows when the
                    // grid is shown, otherwise the reader's current row. Any other option prints
                    // every row the reader returns.
                    if (PrintIsolatesOption == 0)
                    {
                        if (IsolateDisplayGrid.Visible)
                        {
                            // Counts printed reports. It decides whether a page break is needed
                            // and whether anything was printed at all.
                            var numberReports = 0;

                            var recordIndexes = new List<int>();

                            // Rows whose row-index cell holds -1 have no stored record and are
                            // left out. The database decides the order of the query results, not
                            // the order of the selection.
                            foreach (DataGridViewRow row in IsolateDisplayGrid.SelectedRows)
                            {
                                var value = Conversions.ToInteger(row.Cells[DatabaseHelper.RowIndexColumnName].Value);
                                if (value != -1)
                                    recordIndexes.Add(value);
                            }

                            // Builds one placeholder per row index. For example, ids 12 and 40
                            // give "@12, @40" and the clause IN (@12, @40). The parameter names
                            // added below come from the same ids, and they are added in the same
                            // order as the placeholders.
                            var filter = string.Join(", ", recordIndexes.Select(id => $"@{id}"));
                            var sqlQuery = $"SELECT * FROM [{DatabaseHelper.IsolatesTableName}] WHERE [{DatabaseHelper.RowIndexColumnName}] IN ({filter})";
                            // The selected-rows paths pass an empty query-parameter array to the
                            // report routine. The all-records path below passes a one-element
                            // array instead.
                            var queryParams = Array.Empty<string>();

                            // With no ids the statement would read IN (), so nothing is queried.
                            // numberReports stays 0, and the method ends with the "no isolates"
                            // message.
                            if (recordIndexes.Count == 0)
                            {
                                // No row index to query, so no report is printed.
                            }
                            else if (Globals.s_dataEntryFileInfo.FileName.IsAccess())
                            {
                                // Access files are read through OleDb. OleDb binds parameters by
                                // position, so the parameters are added in the same order as the
                                // placeholders in the IN list.
                                using var conn = new OleDbConnection(DatabaseHelper.GetConnectionString(Globals.s_dataEntryFileInfo.FullPath, false));
                                conn.Open();
                                using var command = new OleDbCommand(sqlQuery, conn);

                                foreach (var id in recordIndexes)
                                    command.Parameters.AddWithValue(id.ToString().ToParameterName(), id);

                                using var dataReader = command.ExecuteReader();
                                while (dataReader.Read())
                                {
                                    // Before every report except the first, a new page starts once
                                    // the page already holds the configured number of reports. The
                                    // first report always goes on the current page.
                                    if (numberReports != 0 && printerData.ReportsOnThisPage >= Globals.s_clinicalReportFormat.NumberOfReportsPerPage)
                                        printerData.NewPage();

                                    var aborted = false;

                                    // Each form property is copied into a local, because the
                                    // report routine takes these arrays by ref. The locals are
                                    // assigned back to the properties after the call, so any array
                                    // the routine replaced becomes the form's state.
                                    DataField[] fields, dataEntryFields = DataEntryFields;

                                    DataFieldOtherInfo[] otherInfo, dataEntryFieldsOtherInfo = DataEntryFieldsOtherInfo;

                                    Drug[] drugs, dataEntryDrugs = DataEntryDrugs;

                                    CurrentDrug[] currentDrugs, dataEntryCurrentDrugs = DataEntryCurrentDrugs;

                                    SpecialBreakpoint[] specieBreakpoints, dataEntrySpeciesBreakpoints = DataEntrySpeciesBreakpoints;

                                    CurrentDrug[] additionalBreakpoints, dataEntryAdditionalBreakpoints = DataEntryAdditionalBreakpoints;

                                    var fieldListCopy = DataEntryFieldList;

                                    // The counter passed by ref is reset to 0 for each record.
                                    var i = 0;

                                    var curPanelNum = CurrentPanelNumber;
                                    // Prints one report from the current row of dataReader into
                                    // printerData, using the remapped format and the form's drug
                                    // and breakpoint data.
                                    modReports.PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref aborted, dataReader, ref dataEntryFields, ref dataEntryFieldsOtherInfo, ref dataEntryDrugs, ref dataEntryCurrentDrugs, ref dataEntrySpeciesBreakpoints, ref dataEntryAdditionalBreakpoints, ref queryParams, ref fieldListCopy, ref i, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref curPanelNum, printerData);

                                    // Writes the possibly replaced arrays, the field list and the
                                    // panel number back to the form, so the next record starts
                                    // from the updated state.
                                    fields = dataEntryFields;
                                    otherInfo = dataEntryFieldsOtherInfo;
                                    drugs = dataEntryDrugs;
                                    currentDrugs = dataEntryCurrentDrugs;
                                    specieBreakpoints = dataEntrySpeciesBreakpoints;
                                    additionalBreakpoints = dataEntryAdditionalBreakpoints;
                                    DataEntryFields = fields;
                                    DataEntryFieldsOtherInfo = otherInfo;
                                    DataEntryDrugs = drugs;
                                    DataEntryCurrentDrugs = currentDrugs;
                                    DataEntrySpeciesBreakpoints = specieBreakpoints;
                                    DataEntryAdditionalBreakpoints = additionalBreakpoints;
                                    DataEntryFieldList = fieldListCopy;
                                    CurrentPanelNumber = curPanelNum;
                                    // Closes this report in printerData before the next row's
                                    // page-break check.
                                    printerData.EndOfReport();
                                    numberReports += 1;
                                }
                            }
                            else if (Globals.s_dataEntryFileInfo.FileName.IsSQLite())
                            {
                                // SQLite files follow the same steps as the Access branch, using a
                                // SQLiteConnection and SQLiteCommand.
                                using var conn = new SQLiteConnection(GetSQLiteConnectionString(Globals.s_dataEntryFileInfo.FullPath, false));
                                conn.Open();
                                using var command = new SQLiteCommand(sqlQuery, conn);
                                foreach (var id in recordIndexes)
                                    command.Parameters.AddWithValue(id.ToString().ToParameterName(), id);

                                using var dataReader = command.ExecuteReader();
                                while (dataReader.Read())
                                {
                                    if (numberReports != 0 && printerData.ReportsOnThisPage >= Globals.s_clinicalReportFormat.NumberOfReportsPerPage)
                                        printerData.NewPage();

                                    var aborted = false;

                                    DataField[] fields, dataEntryFields = DataEntryFields;

                                    DataFieldOtherInfo[] otherInfo, dataEntryFieldsOtherInfo = DataEntryFieldsOtherInfo;

                                    Drug[] drugs, dataEntryDrugs = DataEntryDrugs;

                                    CurrentDrug[] currentDrugs, dataEntryCurrentDrugs = DataEntryCurrentDrugs;

                                    SpecialBreakpoint[] specieBreakpoints, dataEntrySpeciesBreakpoints = DataEntrySpeciesBreakpoints;

                                    CurrentDrug[] additionalBreakpoints, dataEntryAdditionalBreakpoints = DataEntryAdditionalBreakpoints;

                                    var fieldListCopy = DataEntryFieldList;

                                    var i = 0;

                                    var curPanelNum = CurrentPanelNumber;
                                    modReports.PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref aborted, dataReader, ref dataEntryFields, ref dataEntryFieldsOtherInfo, ref dataEntryDrugs, ref dataEntryCurrentDrugs, ref dataEntrySpeciesBreakpoints, ref dataEntryAdditionalBreakpoints, ref queryParams, ref fieldListCopy, ref i, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref curPanelNum, printerData);

                                    fields = dataEntryFields;
                                    otherInfo = dataEntryFieldsOtherInfo;
                                    drugs = dataEntryDrugs;
                                    currentDrugs = dataEntryCurrentDrugs;
                                    specieBreakpoints = dataEntrySpeciesBreakpoints;
                                    additionalBreakpoints = dataEntryAdditionalBreakpoints;
                                    DataEntryFields = fields;
                                    DataEntryFieldsOtherInfo = otherInfo;
                                    DataEntryDrugs = drugs;
                                    DataEntryCurrentDrugs = currentDrugs;
                                    DataEntrySpeciesBreakpoints = specieBreakpoints;
                                    DataEntryAdditionalBreakpoints = additionalBreakpoints;
                                    DataEntryFieldList = fieldListCopy;
                                    CurrentPanelNumber = curPanelNum;
                                    printerData.EndOfReport();
                                    numberReports += 1;
                                }
                            }
                            else
                            {
                                // For any other file type, the records are filtered while the file
                                // is read. The first criterion is left empty, and the second
                                // matches the row-index column against the tab-separated ids, for
                                // example "12\t40".
                                var memoryQuery = new[]
                                {
                                    new Criteria(),
                                    new Criteria
                                    {
                                        FieldName = DatabaseHelper.RowIndexColumnName,
                                        TextValues = string.Join("\t", recordIndexes)
                                    }
                                };

                                // The matching records are copied into an in-memory SQLite table
                                // with the data-entry field layout. The print loop can then read
                                // them through a data reader, like the other two branches.
                                using var memoryConnection = new SQLiteConnection(SQLiteConnectionString_MemoryDB);
                                memoryConnection.Open();
                                CreateSQLiteTableDef(memoryConnection, DatabaseHelper.IsolatesTableName, DataEntryFields);
                                // Element 0 of DataEntryFields is skipped (1-based array), and the
                                // row-index column is left out of the INSERT. Column list and
                                // parameter list are built from the same names in the same order,
                                // so each value lands in its own column.
                                var fieldsNames = DataEntryFields.Skip(1).Where(f => (f.dbName ?? "") != (DatabaseHelper.RowIndexColumnName ?? "")).Select(f => f.dbName).ToArray();
                                var queryFields = string.Join(", ", fieldsNames.Select(f => $"[{f}]"));
                                var queryValues = string.Join(", ", fieldsNames.Select(f => f.ToParameterName()));
                                // All inserts run inside one transaction and are committed
                                // together once the file has been read.
                                using (var transaction = memoryConnection.BeginTransaction())
                                {
                                    using var insertCommand = new SQLiteCommand($"INSERT INTO [{DatabaseHelper.IsolatesTableName}] ({queryFields}) VALUES ({queryValues})", memoryConnection);
                                    // The file is opened with the OEM encoding for the
                                    // laboratory's country code and filtered by memoryQuery, so
                                    // only the selected records are returned.
                                    using var dbaseReader = new Reader(Globals.s_dataEntryFileInfo.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode), null, false, false, memoryQuery);
                                    // GetNextRecord returns null after the last matching record,
                                    // which ends the copy loop.
                                    var fieldsValue = dbaseReader.GetNextRecord(true, null, false);
                                    while (!(fieldsValue is null))
                                    {
                                        // The command object is reused for every record, so the
                                        // previous record's parameters are cleared before the new
                                        // values are added.
                                        insertCommand.Parameters.Clear();
                                        foreach (var fieldName in fieldsNames)
                                            insertCommand.Parameters.AddWithValue(fieldName.ToParameterName(), fieldsValue[fieldName]);
                                        insertCommand.ExecuteNonQuery();
                                        fieldsValue = dbaseReader.GetNextRecord(true, null, false);
                                    }
                                    transaction.Commit();
                                }

                                // Reads back every row of the in-memory table, which holds only
                                // the records that matched the criteria.
                                using var memoryCommand = new SQLiteCommand($"SELECT * FROM [{DatabaseHelper.IsolatesTableName}]", memoryConnection);
                                using var memoryReader = memoryCommand.ExecuteReader();
                                while (memoryReader.Read())
                                {
                                    if (numberReports != 0 && printerData.ReportsOnThisPage >= Globals.s_clinicalReportFormat.NumberOfReportsPerPage)
                                        printerData.NewPage();

                                    var aborted = false;

                                    DataField[] fields;
                                    var dataEntryFields = DataEntryFields;

                                    DataFieldOtherInfo[] otherInfo;
                                    var dataEntryFieldsOtherInfo = DataEntryFieldsOtherInfo;

                                    Drug[] drugs;
                                    var dataEntryDrugs = DataEntryDrugs;

                                    CurrentDrug[] currentDrugs;
                                    var dataEntryCurrentDrugs = DataEntryCurrentDrugs;

                                    SpecialBreakpoint[] specieBreakpoints;
                                    var dataEntrySpeciesBreakpoints = DataEntrySpeciesBreakpoints;

                                    CurrentDrug[] additionalBreakpoints;
                                    var dataEntryAdditionalBreakpoints = DataEntryAdditionalBreakpoints;

                                    var fieldListCopy = DataEntryFieldList;

                                    var i = 0;

                                    var curPanelNum = CurrentPanelNumber;
                                    modReports.PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref aborted, memoryReader, ref dataEntryFields, ref dataEntryFieldsOtherInfo, ref dataEntryDrugs, ref dataEntryCurrentDrugs, ref dataEntrySpeciesBreakpoints, ref dataEntryAdditionalBreakpoints, ref queryParams, ref fieldListCopy, ref i, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref curPanelNum, printerData);

                                    fields = dataEntryFields;
                                    otherInfo = dataEntryFieldsOtherInfo;
                                    drugs = dataEntryDrugs;
                                    currentDrugs = dataEntryCurrentDrugs;
                                    specieBreakpoints = dataEntrySpeciesBreakpoints;
                                    additionalBreakpoints = dataEntryAdditionalBreakpoints;
                                    DataEntryFields = fields;
                                    DataEntryFieldsOtherInfo = otherInfo;
                                    DataEntryDrugs = drugs;
                                    DataEntryCurrentDrugs = currentDrugs;
                                    DataEntrySpeciesBreakpoints = specieBreakpoints;
                                    DataEntryAdditionalBreakpoints = additionalBreakpoints;
                                    DataEntryFieldList = fieldListCopy;
                                    CurrentPanelNumber = curPanelNum;
                                    printerData.EndOfReport();
                                    numberReports += 1;
                                }
                            }

                            // With two reports per page and a single report on the last page, the
                            // last item in printerData is removed. The guard skips this step when
                            // nothing was printed.
                            if (numberReports > 0 && Globals.s_clinicalReportFormat.NumberOfReportsPerPage == 2 && printerData.ReportsOnThisPage == 1)
                                printerData.RemoveLastItem();

                            // Blank pages are dropped before the caller receives printerData.
                            printerData.RemoveBlankPages();

                            // The grid path succeeds only when at least one selected row produced
                            // a report.
                            retValue = numberReports > 0;
                        }
                        else if (reader.Read())
                        {
                            // Without the grid, only the reader's current row is printed. One
                            // report needs no page-break check or trimming, so success is set
                            // directly.
                            var queryParams = Array.Empty<string>();

                            var aborted = false;

                            DataField[] fields;
                            var dataEntryFields = DataEntryFields;

                            DataFieldOtherInfo[] otherInfo;
                            var dataEntryFieldsOtherInfo = DataEntryFieldsOtherInfo;

                            Drug[] drugs;
                            var dataEntryDrugs = DataEntryDrugs;

                            CurrentDrug[] currentDrugs;
                            var dataEntryCurrentDrugs = DataEntryCurrentDrugs;

                            SpecialBreakpoint[] specieBreakpoints;
                            var dataEntrySpeciesBreakpoints = DataEntrySpeciesBreakpoints;

                            CurrentDrug[] additionalBreakpoints;
                            var dataEntryAdditionalBreakpoints = DataEntryAdditionalBreakpoints;

                            var fieldListCopy = DataEntryFieldList;

                            var i = 0;

                            var curPanelNum = CurrentPanelNumber;
                            // Same call as the other paths, but it reads from the caller's reader
                            // at the row just advanced to.
                            modReports.PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref aborted, reader, ref dataEntryFields, ref dataEntryFieldsOtherInfo, ref dataEntryDrugs, ref dataEntryCurrentDrugs, ref dataEntrySpeciesBreakpoints, ref dataEntryAdditionalBreakpoints, ref queryParams, ref fieldListCopy, ref i, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref curPanelNum, printerData);

                            fields = dataEntryFields;
                            otherInfo = dataEntryFieldsOtherInfo;
                            drugs = dataEntryDrugs;
                            currentDrugs = dataEntryCurrentDrugs;
                            specieBreakpoints = dataEntrySpeciesBreakpoints;
                            additionalBreakpoints = dataEntryAdditionalBreakpoints;
                            DataEntryFields = fields;
                            DataEntryFieldsOtherInfo = otherInfo;
                            DataEntryDrugs = drugs;
                            DataEntryCurrentDrugs = currentDrugs;
                            DataEntrySpeciesBreakpoints = specieBreakpoints;
                            DataEntryAdditionalBreakpoints = additionalBreakpoints;
                            DataEntryFieldList = fieldListCopy;
                            CurrentPanelNumber = curPanelNum;
                            printerData.EndOfReport();
                            retValue = true;
                        }
                    }
                    else
                    {
                        // All-records path: every remaining row of the reader is printed, using a
                        // one-element query-parameter array.
                        var queryParams = new string[1];
                        var numberReports = 0;
                        while (reader.Read())
                        {
                            // Same page-break rule as the other paths: a new page starts before a
                            // report only when the current page is already full.
                            if (numberReports != 0 && printerData.ReportsOnThisPage >= Globals.s_clinicalReportFormat.NumberOfReportsPerPage)
                                printerData.NewPage();

                            var aborted = false;

                            DataField[] fields;
                            var dataEntryFields = DataEntryFields;

                            DataFieldOtherInfo[] otherInfo;
                            var dataEntryFieldsOtherInfo = DataEntryFieldsOtherInfo;

                            Drug[] drugs;
                            var dataEntryDrugs = DataEntryDrugs;

                            CurrentDrug[] currentDrugs;
                            var dataEntryCurrentDrugs = DataEntryCurrentDrugs;

                            SpecialBreakpoint[] specieBreakpoints;
                            var dataEntrySpeciesBreakpoints = DataEntrySpeciesBreakpoints;

                            CurrentDrug[] additionalBreakpoints;
                            var dataEntryAdditionalBreakpoints = DataEntryAdditionalBreakpoints;

                            var fieldListCopy = DataEntryFieldList;

                            var i = 0;

                            var curPanelNum = CurrentPanelNumber;
                            modReports.PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref aborted, reader, ref dataEntryFields, ref dataEntryFieldsOtherInfo, ref dataEntryDrugs, ref dataEntryCurrentDrugs, ref dataEntrySpeciesBreakpoints, ref dataEntryAdditionalBreakpoints, ref queryParams, ref fieldListCopy, ref i, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref curPanelNum, printerData);

                            fields = dataEntryFields;
                            otherInfo = dataEntryFieldsOtherInfo;
                            drugs = dataEntryDrugs;
                            currentDrugs = dataEntryCurrentDrugs;
                            specieBreakpoints = dataEntrySpeciesBreakpoints;
                            additionalBreakpoints = dataEntryAdditionalBreakpoints;
                            DataEntryFields = fields;
                            DataEntryFieldsOtherInfo = otherInfo;
                            DataEntryDrugs = drugs;
                            DataEntryCurrentDrugs = currentDrugs;
                            DataEntrySpeciesBreakpoints = specieBreakpoints;
                            DataEntryAdditionalBreakpoints = additionalBreakpoints;
                            DataEntryFieldList = fieldListCopy;
                            CurrentPanelNumber = curPanelNum;
                            printerData.EndOfReport();
                            numberReports += 1;
                        }

                        // Same last-page trimming as the grid path, applied after all reader rows
                        // have been printed.
                        if (Globals.s_clinicalReportFormat.NumberOfReportsPerPage == 2 && printerData.ReportsOnThisPage == 1)
                            printerData.RemoveLastItem();

                        printerData.RemoveBlankPages();

                        retValue = numberReports > 0;
                    }

                    break;
            }

            // Reached with retValue false when no report was printed, including when
            // PrintFormatOption is not 0.
            if (!retValue)
            {
                Interaction.MsgBox(ThereAreNoIsolatesToPrint, MsgBoxStyle.OkOnly);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Selects the combo item that matches DataEntryOrigin: "h" selects Human, "a" Animal, "f"
        /// Food and "e" Environment. Null or any other code looks for Human. The scan stops at the
        /// first matching item, and index 0 is the fallback only when the combo has no selection.
        /// </summary>
        private void SetOriginType()
        {
            var comboBox = OriginTypeComboBox;
            var lastComboBoxIndex = comboBox.Items.Count - 1;
            for (int index = 0, loopTo = lastComboBoxIndex; index <= loopTo; index++)
            {
                bool found = false;
                // A null origin is treated as an empty string, so it takes the default case and
                // looks for Human.
                switch (DataEntryOrigin ?? "")
                {
                    case var @case when @case == "h":
                        {
                            // Exact match: the final false selects binary, case-sensitive
                            // comparison of the item against the resource string.
                            if (!Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(OriginTypeComboBox.Items[index], Human, false)))
                            {
                                // This break leaves only the switch. The outer loop moves on to
                                // the next item.
                                break;
                            }

                            comboBox.SelectedIndex = index;
                            found = true;
                            break;
                        }

                    case var case1 when case1 == "a":
                        {
                            if (!Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(OriginTypeComboBox.Items[index], Animal, false)))
                            {
                                break;
                            }

                            comboBox.SelectedIndex = index;
                            found = true;
                            break;
                        }

                    case var case2 when case2 == "f":
                        {
                            if (!Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(OriginTypeComboBox.Items[index], Food, false)))
                            {
                                break;
                            }

                            comboBox.SelectedIndex = index;
                            found = true;
                            break;
                        }

                    case var case3 when case3 == "e":
                        {
                            if (!Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(OriginTypeComboBox.Items[index], TorroTec.TorroTec_Resources.Resources.Environment, false)))
                            {
                                break;
                            }

                            comboBox.SelectedIndex = index;
                            found = true;
                            break;
                        }

                    default:
                        {
                            if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(OriginTypeComboBox.Items[index], Human, false)))
                            {
                                comboBox.SelectedIndex = index;
                                found = true;
                            }

                            break;
                        }
                }

                // Stops scanning at the first matching item, so duplicate entries resolve to the
                // earliest one.
                if (found)
                    break;
            }

            // When no item matched, an earlier selection is kept. Index 0 is chosen only when
            // nothing is selected at all.
            if (comboBox.SelectedIndex == -1)
                comboBox.SelectedIndex = 0;
        }
    }
}
