/*
 * Prints clinical susceptibility reports, one per isolate record, and preselects the specimen
 * origin in a combo box. PrintReportsFromReader first rebuilds a working report format by mapping
 * each field named in the global clinical format to this form's own field numbers. It then takes
 * records either from the reader it is given, or, for isolates selected in a visible grid, by
 * reopening the data-entry file through OleDb, SQLite or a dBASE reader copied into an in-memory
 * SQLite table. Every record goes to PrintClinicalReportFromReader, inserting a page break
 * whenever the current page already holds the configured number of reports. The form's arrays are
 * passed by ref and written back after each call, so anything the report code changes carries over
 * to the next report. SetOriginType maps the one-letter DataEntryOrigin code to a combo item,
 * falling back to the first item.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using TorroTec;
using static TorroTec.dBASE_Library;
using TorroTec.TorroTec_Resources;
using TorroTec_Resources = TorroTec.TorroTec_Resources;
using static CALNEVIO.modReports;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
    {
        // The fields and properties this part uses are declared once, in DataEntryForm.LoadAndInterpret.cs and DataEntryForm.ControlFields.cs

        #region Methods
        /// <summary>
        /// Returns true if at least one report was printed into printerData; otherwise it shows a
        /// message box and returns false.
        /// </summary>
        private bool PrintReportsFromReader(IDataReader reader, PrintDataContainer printerData)
        {
            var retVal = false;
            switch (PrintFormatOption)
            {
                // Clinical format
                case 0:
                    // Starts from the global format so that page layout settings carry over; only
                    // the three field lists are rebuilt below.
                    _dataEntryClinicalReportFormat = Globals.s_clinicalReportFormat;
                    // A one-element array has UBound 0, so slot 0 stays unused and the lists are
                    // filled from index 1, matching the 1-based loops.
                    _dataEntryClinicalReportFormat.DataFieldsClinical1 = new int[1];
                    _dataEntryClinicalReportFormat.DataFieldsClinical2 = new int[1];
                    _dataEntryClinicalReportFormat.DataFieldsResults = new int[1];

                    // Each entry j is an index into Globals.s_labDataFields. That field's dbName
                    // is looked up in DataEntryFields, and only names present in this file are
                    // kept. For example, three configured fields of which one is absent leave a
                    // list of length 3 with slots 1 and 2 filled.
                    for (var j = 1; j <= Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical1, 1); j++)
                    {
                        // A property cannot be passed by ref, so the array goes through a local
                        // and is written back after the lookup.
                        var fields = DataEntryFields;
                        var v = modConfigurationRoutines.GetFieldNumberFromFieldName(ref fields, Globals.s_labDataFields[Globals.s_clinicalReportFormat.DataFieldsClinical1[j]].dbName);
                        DataEntryFields = fields;
                        if (v > 0)
                        {
                            // UBound + 1 is the current length, so the extra + 1 grows the array
                            // by exactly one slot, which then receives the new field number.
                            Array.Resize(ref _dataEntryClinicalReportFormat.DataFieldsClinical1, Information.UBound(_dataEntryClinicalReportFormat.DataFieldsClinical1, 1) + 1 + 1);
                            _dataEntryClinicalReportFormat.DataFieldsClinical1[Information.UBound(_dataEntryClinicalReportFormat.DataFieldsClinical1, 1)] = v;
                        }
                    }

                    // Same mapping as above, for the second block of clinical fields.
                    for (var j = 1; j <= Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical2, 1); j++)
                    {
                        var fields = DataEntryFields;
                        var v = modConfigurationRoutines.GetFieldNumberFromFieldName(ref fields, Globals.s_labDataFields[Globals.s_clinicalReportFormat.DataFieldsClinical2[j]].dbName);
                        DataEntryFields = fields;
                        if (v > 0)
                        {
                            Array.Resize(ref _dataEntryClinicalReportFormat.DataFieldsClinical2, Information.UBound(_dataEntryClinicalReportFormat.DataFieldsClinical2, 1) + 1 + 1);
                            _dataEntryClinicalReportFormat.DataFieldsClinical2[Information.UBound(_dataEntryClinicalReportFormat.DataFieldsClinical2, 1)] = v;
                        }
                    }

                    // Same mapping again, for the results fields.
                    for (var j = 1; j <= Information.UBound(Globals.s_clinicalReportFormat.DataFieldsResults, 1); ++j)
                    {
                        var fields = DataEntryFields;
                        var v = modConfigurationRoutines.GetFieldNumberFromFieldName(ref fields, Globals.s_labDataFields[Globals.s_clinicalReportFormat.DataFieldsResults[j]].dbName);
                        DataEntryFields = fields;
                        if (v > 0)
                        {
                            Array.Resize(ref _dataEntryClinicalReportFormat.DataFieldsResults, Information.UBound(_dataEntryClinicalReportFormat.DataFieldsResults, 1) + 1 + 1);
                            _dataEntryClinicalReportFormat.DataFieldsResults[Information.UBound(_dataEntryClinicalReportFormat.DataFieldsResults, 1)] = v;
                        }
                    }

                    if (PrintIsolatesOption == 0)
                    {
                        // With the grid hidden there are no selected rows to use, so only the row
                        // the caller's reader is positioned on is printed.
                        if (IsolateDisplayGrid.Visible)
                        {
                            // j counts printed reports. It suppresses the page-break check before
                            // the first report and decides the return value.
                            var j = 0;
                            var selectedIDs = new List<int>();
                            foreach (DataGridViewRow row in IsolateDisplayGrid.SelectedRows)
                            {
                                // The row-index cell identifies the record in the file; rows
                                // holding -1 are left out of the selection.
                                var id = Conversions.ToInteger(row.Cells[DatabaseHelper.RowIndexColumnName].Value);
                                if (id != -1)
                                {
                                    selectedIDs.Add(id);
                                }
                            }

                            // Builds one placeholder per id, for example ids 4 and 9 give "@4,
                            // @9". The names added to the command below must match these
                            // placeholders.
                            var paramNames = string.Join(", ", selectedIDs.Select(id => string.Format("@{0}", id)));
                            // Table and column names go in through string.Format inside brackets;
                            // the ids themselves are bound as parameters.
                            var sql = "SELECT * FROM [{0}] WHERE [{1}] IN ({2})";
                            
                            // Empty argument array passed by ref to every report call on this
                            // path.
                            var input = Array.Empty<string>();

                            // The backend is chosen from the file name: Access through OleDb,
                            // SQLite natively, and anything else is read as dBASE.
                            if (Globals.s_dataEntryFileInfo.FileName.IsAccess() && selectedIDs.Count == 0)
                            {
                                // No selected isolates to query, so nothing is printed.
                            }
                            else if (Globals.s_dataEntryFileInfo.FileName.IsAccess())
                            {
                                using (var reader_ = new OleDbConnection(DatabaseHelper.GetConnectionString(Globals.s_dataEntryFileInfo.FullPath)))
                                {
                                    reader_.Open();
                                    using (var command = new OleDbCommand(string.Format(sql, DatabaseHelper.IsolatesTableName, DatabaseHelper.RowIndexColumnName, paramNames), reader_))
                                    {
                                        foreach (var id in selectedIDs)
                                        {
                                            command.Parameters.AddWithValue(id.ToString().ToParameterName(), id);
                                        }

                                        using (var dataReader = command.ExecuteReader())
                                        {
                                            while (dataReader.Read())
                                            {
                                                // Before every report but the first, a new page
                                                // starts once the page is full. With 2 reports per
                                                // page, the third record sees ReportsOnThisPage = 2
                                                // and triggers NewPage.
                                                if (j != 0)
                                                {
                                                    if (printerData.ReportsOnThisPage >= Globals.s_clinicalReportFormat.NumberOfReportsPerPage)
                                                    {
                                                        printerData.NewPage();
                                                    }
                                                }
                                                // Header printing is off and report type 0 is used
                                                // for each isolate report.
                                                var _argprintHeader = false;
                                                var _argFields = DataEntryFields;
                                                var _argFieldsOtherInfo = DataEntryFieldsOtherInfo;
                                                var _argDrugs = DataEntryDrugs;
                                                var _argCurrentDrugs = DataEntryCurrentDrugs;
                                                var _argSpeciesBreakpoints = DataEntrySpeciesBreakpoints;
                                                var _argAdditionalBreakpoints = DataEntryAdditionalBreakpoints;
                                                var _argDataEntryFieldList = DataEntryFieldList;
                                                var _argreportType = 0;
                                                var _argcurrentPanelNumber = CurrentPanelNumber;
                                                // All the form's arrays and the panel number are
                                                // passed by ref. The assignments that follow store
                                                // back any replacement arrays, so later reports use
                                                // them.
                                                PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref _argprintHeader, dataReader, ref _argFields, ref _argFieldsOtherInfo, ref _argDrugs, ref _argCurrentDrugs, ref _argSpeciesBreakpoints, ref _argAdditionalBreakpoints, ref input, ref _argDataEntryFieldList, ref _argreportType, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref _argcurrentPanelNumber, printerData);
                                                DataEntryFields = _argFields;
                                                DataEntryFieldsOtherInfo = _argFieldsOtherInfo;
                                                DataEntryDrugs = _argDrugs;
                                                DataEntryCurrentDrugs = _argCurrentDrugs;
                                                DataEntrySpeciesBreakpoints = _argSpeciesBreakpoints;
                                                DataEntryAdditionalBreakpoints = _argAdditionalBreakpoints;
                                                DataEntryFieldList = _argDataEntryFieldList;
                                                CurrentPanelNumber = _argcurrentPanelNumber;
                                                // Closes the report so the printer data's per-page
                                                // count advances before the next page-break check.
                                                printerData.EndOfReport();
                                                ++j;
                                            }
                                        }
                                    }
                                }
                            }

                            else if (Globals.s_dataEntryFileInfo.FileName.IsSQLite())
                            {
                                // Same flow as the Access branch, using a SQLite connection and
                                // command; the same page-break and write-back rules apply.
                                using (var reader_ = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.s_dataEntryFileInfo.FullPath)))
                                {
                                    reader_.Open();
                                    using (var command = new SQLiteCommand(string.Format(sql, DatabaseHelper.IsolatesTableName, DatabaseHelper.RowIndexColumnName, paramNames), reader_))
                                    {
                                        foreach (var id in selectedIDs)
                                        {
                                            command.Parameters.AddWithValue(id.ToString().ToParameterName(), id);
                                        }

                                        using (var sqliteReader = command.ExecuteReader())
                                        {
                                            while (sqliteReader.Read())
                                            {
                                                if (j != 0)
                                                {
                                                    if (printerData.ReportsOnThisPage >= Globals.s_clinicalReportFormat.NumberOfReportsPerPage)
                                                    {
                                                        printerData.NewPage();
                                                    }
                                                }
                                                var _argprintHeader1 = false;
                                                var _argFields1 = DataEntryFields;
                                                var _argFieldsOtherInfo1 = DataEntryFieldsOtherInfo;
                                                var _argDrugs1 = DataEntryDrugs;
                                                var _argCurrentDrugs1 = DataEntryCurrentDrugs;
                                                var _argSpeciesBreakpoints1 = DataEntrySpeciesBreakpoints;
                                                var _argAdditionalBreakpoints1 = DataEntryAdditionalBreakpoints;
                                                var _argDataEntryFieldList1 = DataEntryFieldList;
                                                var _argreportType1 = 0;
                                                var _argcurrentPanelNumber1 = CurrentPanelNumber;
                                                PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref _argprintHeader1, sqliteReader, ref _argFields1, ref _argFieldsOtherInfo1, ref _argDrugs1, ref _argCurrentDrugs1, ref _argSpeciesBreakpoints1, ref _argAdditionalBreakpoints1, ref input, ref _argDataEntryFieldList1, ref _argreportType1, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref _argcurrentPanelNumber1, printerData);
                                                DataEntryFields = _argFields1;
                                                DataEntryFieldsOtherInfo = _argFieldsOtherInfo1;
                                                DataEntryDrugs = _argDrugs1;
                                                DataEntryCurrentDrugs = _argCurrentDrugs1;
                                                DataEntrySpeciesBreakpoints = _argSpeciesBreakpoints1;
                                                DataEntryAdditionalBreakpoints = _argAdditionalBreakpoints1;
                                                DataEntryFieldList = _argDataEntryFieldList1;
                                                CurrentPanelNumber = _argcurrentPanelNumber1;
                                                printerData.EndOfReport();
                                                ++j;
                                            }
                                        }
                                    }
                                }
                            }

                            else // DBF
                            {
                                // The criteria array is used 1-based: slot 1 limits the dBASE read
                                // to the selected row indexes, and slot 0 is left at its defaults.
                                var tempCriteria = new Criteria[2];
                                tempCriteria[1].FieldName = DatabaseHelper.RowIndexColumnName;
                                // Ids are passed to the dBASE reader as one tab-separated string,
                                // for example "4\t9".
                                tempCriteria[1].TextValues = string.Join("\t", selectedIDs);

                                // The dBASE records are copied into an in-memory SQLite table so
                                // they can be printed through a SQLite data reader like the other
                                // backends. The table lives only as long as this connection.
                                using (var uploadConn = new SQLiteConnection(SQLite_Database.SQLiteConnectionString_MemoryDB))
                                {
                                    uploadConn.Open();

                                    // The table's columns come from DataEntryFields, so the
                                    // inserted field names below match its definition.
                                    SQLite_Database.CreateSQLiteTableDef(uploadConn, DatabaseHelper.IsolatesTableName, DataEntryFields);

                                    // Skip(1) drops the unused slot 0 of the field array, and the
                                    // row-index column is left out of the insert list.
                                    var fieldNames = DataEntryFields.Skip(1).Where(f => (f.dbName ?? "") != (DatabaseHelper.RowIndexColumnName ?? ""))
                                                            .Select(f => f.dbName).ToArray();
                                    var dbFieldNames = string.Join(", ", fieldNames.Select(f => string.Format("[{0}]", f)));
                                    var paramDbFieldNames = string.Join(", ", fieldNames.Select(f => f.ToParameterName()));

                                    // All rows are inserted in one transaction that is committed
                                    // only after the last record. If an exception occurs first,
                                    // disposing the uncommitted transaction rolls it back.
                                    using (var transaction = uploadConn.BeginTransaction())
                                    {
                                        using (var cmd = new SQLiteCommand(string.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", DatabaseHelper.IsolatesTableName, dbFieldNames, paramDbFieldNames), uploadConn))
                                        using (var dbfReader = new Reader(Globals.s_dataEntryFileInfo.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode), null, false, false, tempCriteria))
                                        {
                                            // GetNextRecord returns null when no matching records
                                            // remain, which ends the copy loop.
                                            var record = dbfReader.GetNextRecord(true);
                                            while (record != null)
                                            {
                                                // One command is reused for every record, so the
                                                // previous record's parameters are cleared before
                                                // the new values are bound by field name.
                                                cmd.Parameters.Clear();
                                                foreach (var fld in fieldNames)
                                                {
                                                    cmd.Parameters.AddWithValue(fld.ToParameterName(), record[fld]);
                                                }
                                                cmd.ExecuteNonQuery();
                                                record = dbfReader.GetNextRecord(true);
                                            }
                                        }
                                        transaction.Commit();
                                    }

                                    // Read temp DB and print
                                    using (var memReader = new SQLiteCommand(string.Format("SELECT * FROM [{0}]", DatabaseHelper.IsolatesTableName), uploadConn))
                                    using (var sqliteReader = memReader.ExecuteReader())
                                    {
                                        // Reads back every row of the temporary table, which holds
                                        // only the selected records, and prints them with the same
                                        // page-break rule.
                                        while (sqliteReader.Read())
                                        {
                                            if (j != 0)
                                            {
                                                if (printerData.ReportsOnThisPage >= Globals.s_clinicalReportFormat.NumberOfReportsPerPage)
                                                {
                                                    printerData.NewPage();
                                                }
                                            }
                                            var _argprintHeader1 = false;
                                            var _argFields1 = DataEntryFields;
                                            var _argFieldsOtherInfo1 = DataEntryFieldsOtherInfo;
                                            var _argDrugs1 = DataEntryDrugs;
                                            var _argCurrentDrugs1 = DataEntryCurrentDrugs;
                                            var _argSpeciesBreakpoints1 = DataEntrySpeciesBreakpoints;
                                            var _argAdditionalBreakpoints1 = DataEntryAdditionalBreakpoints;
                                            var _argDataEntryFieldList1 = DataEntryFieldList;
                                            var _argreportType1 = 0;
                                            var _argcurrentPanelNumber1 = CurrentPanelNumber;
                                            PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref _argprintHeader1, sqliteReader, ref _argFields1, ref _argFieldsOtherInfo1, ref _argDrugs1, ref _argCurrentDrugs1, ref _argSpeciesBreakpoints1, ref _argAdditionalBreakpoints1, ref input, ref _argDataEntryFieldList1, ref _argreportType1, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref _argcurrentPanelNumber1, printerData);
                                            DataEntryFields = _argFields1;
                                            DataEntryFieldsOtherInfo = _argFieldsOtherInfo1;
                                            DataEntryDrugs = _argDrugs1;
                                            DataEntryCurrentDrugs = _argCurrentDrugs1;
                                            DataEntrySpeciesBreakpoints = _argSpeciesBreakpoints1;
                                            DataEntryAdditionalBreakpoints = _argAdditionalBreakpoints1;
                                            DataEntryFieldList = _argDataEntryFieldList1;
                                            CurrentPanelNumber = _argcurrentPanelNumber1;
                                            printerData.EndOfReport();
                                            ++j;
                                        }
                                    }
                                }
                            }

                            // With 2 reports per page and only one on the last page,
                            // RemoveLastItem is called. The j > 0 check skips this when nothing
                            // was printed.
                            if (j > 0 && Globals.s_clinicalReportFormat.NumberOfReportsPerPage == 2 && printerData.ReportsOnThisPage == 1)
                            {
                                printerData.RemoveLastItem();
                            }

                            // Runs after all reports so that pages left empty by the page-break
                            // logic are dropped.
                            printerData.RemoveBlankPages();

                            // Success means at least one selected isolate was actually found and
                            // printed.
                            retVal = j > 0;
                        }
                        else if (reader.Read())
                        {
                            // Prints only the row the caller's reader is already positioned on;
                            // the reader is not advanced further.
                            var args = Array.Empty<string>();
                            var _argprintHeader2 = false;
                            var _argFields2 = DataEntryFields;
                            var _argFieldsOtherInfo2 = DataEntryFieldsOtherInfo;
                            var _argDrugs2 = DataEntryDrugs;
                            var _argCurrentDrugs2 = DataEntryCurrentDrugs;
                            var _argSpeciesBreakpoints2 = DataEntrySpeciesBreakpoints;
                            var _argAdditionalBreakpoints2 = DataEntryAdditionalBreakpoints;
                            var _argDataEntryFieldList2 = DataEntryFieldList;
                            var _argreportType2 = 0;
                            var _argcurrentPanelNumber2 = CurrentPanelNumber;
                            PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref _argprintHeader2, reader, ref _argFields2, ref _argFieldsOtherInfo2, ref _argDrugs2, ref _argCurrentDrugs2, ref _argSpeciesBreakpoints2, ref _argAdditionalBreakpoints2, ref args, ref _argDataEntryFieldList2, ref _argreportType2, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref _argcurrentPanelNumber2, printerData);
                            DataEntryFields = _argFields2;
                            DataEntryFieldsOtherInfo = _argFieldsOtherInfo2;
                            DataEntryDrugs = _argDrugs2;
                            DataEntryCurrentDrugs = _argCurrentDrugs2;
                            DataEntrySpeciesBreakpoints = _argSpeciesBreakpoints2;
                            DataEntryAdditionalBreakpoints = _argAdditionalBreakpoints2;
                            DataEntryFieldList = _argDataEntryFieldList2;
                            CurrentPanelNumber = _argcurrentPanelNumber2;
                            printerData.EndOfReport();
                            // Reached only when reader.Read() returned a row, so one report was
                            // printed.
                            retVal = true;
                        }

                    }
                    else
                    {
                        // On this path the argument array has one element, unlike the empty array
                        // used for selected-isolate printing.
                        var args = new string[1];
                        var j = 0;

                        // Prints every remaining row of the caller's reader, using the same
                        // page-break rule as the selected-isolate paths.
                        while (reader.Read())
                        {
                            if (j != 0)
                            {
                                if (printerData.ReportsOnThisPage >= Globals.s_clinicalReportFormat.NumberOfReportsPerPage)
                                {
                                    printerData.NewPage();
                                }
                            }
                            var _argprintHeader = false;
                            var _argFields = DataEntryFields;
                            var _argFieldsOtherInfo = DataEntryFieldsOtherInfo;
                            var _argDrugs = DataEntryDrugs;
                            var _argCurrentDrugs = DataEntryCurrentDrugs;
                            var _argSpeciesBreakpoints = DataEntrySpeciesBreakpoints;
                            var _argAdditionalBreakpoints = DataEntryAdditionalBreakpoints;
                            var _argDataEntryFieldList = DataEntryFieldList;
                            var _argreportType = 0;
                            var _argcurrentPanelNumber = CurrentPanelNumber;
                            PrintClinicalReportFromReader(ref _dataEntryClinicalReportFormat, ref _argprintHeader, reader, ref _argFields, ref _argFieldsOtherInfo, ref _argDrugs, ref _argCurrentDrugs, ref _argSpeciesBreakpoints, ref _argAdditionalBreakpoints, ref args, ref _argDataEntryFieldList, ref _argreportType, ref Globals.s_expertRulesAlertCombinedDataEntry, ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxInterpretation, ref _dataEntryDrugPanelsSelectiveCurrent, ref _argcurrentPanelNumber, printerData);
                            DataEntryFields = _argFields;
                            DataEntryFieldsOtherInfo = _argFieldsOtherInfo;
                            DataEntryDrugs = _argDrugs;
                            DataEntryCurrentDrugs = _argCurrentDrugs;
                            DataEntrySpeciesBreakpoints = _argSpeciesBreakpoints;
                            DataEntryAdditionalBreakpoints = _argAdditionalBreakpoints;
                            DataEntryFieldList = _argDataEntryFieldList;
                            CurrentPanelNumber = _argcurrentPanelNumber;
                            printerData.EndOfReport();
                            ++j;
                        }

                        // Same last-page rule as the selected path, applied to the full run of
                        // reports.
                        if (Globals.s_clinicalReportFormat.NumberOfReportsPerPage == 2 && printerData.ReportsOnThisPage == 1)
                        {
                            printerData.RemoveLastItem();
                        }

                        printerData.RemoveBlankPages();

                        // An empty reader leaves j at 0, so the message below is shown.
                        retVal = j > 0;
                    }

                    break;
            }

            // Every path that printed nothing ends here, including an unhandled PrintFormatOption.
            if (!retVal)
            {
                _ = Interaction.MsgBox(TorroTec_Resources.Resources.ThereAreNoIsolatesToPrint, MsgBoxStyle.OkOnly);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Selects the origin item matching DataEntryOrigin, using the Human item for unknown or
        /// null codes, and falls back to the first item when no item matches at all.
        /// </summary>
        private void SetOriginType()
        {
            // Items are scanned in order and the loop stops at the first match, so a duplicated
            // label selects its first occurrence.
            foreach (var obj in OriginTypeComboBox.Items)
            {
                var done = false;
                // A null code becomes "" and so takes the default case, which selects Human.
                switch(DataEntryOrigin ?? "")
                {
                    case "h":
                        // The last argument false makes the comparison binary rather than
                        // text-based, so an item must equal the resource string exactly, including
                        // case.
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(obj, Resources.Human, false)))
                        {
                            OriginTypeComboBox.SelectedItem = obj;
                            done = true;
                        }
                        break;
                    case "a":
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(obj, Resources.Animal, false)))
                        {
                            OriginTypeComboBox.SelectedItem = obj;
                            done = true;
                        }
                        break;
                    case "f":
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(obj, Resources.Food, false)))
                        {
                            OriginTypeComboBox.SelectedItem = obj;
                            done = true;
                        }
                        break;
                    case "e":
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(obj, Resources.Environment, false)))
                        {
                            OriginTypeComboBox.SelectedItem = obj;
                            done = true;
                        }
                        break;
                    default:
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(obj, Resources.Human, false)))
                        {
                            OriginTypeComboBox.SelectedItem = obj;
                            done = true;
                        }
                        break;
                }
                if (done)
                {
                    break;
                }
            }

            // Runs when no item matched the expected label, so the combo box never ends up without
            // a selection.
            if (OriginTypeComboBox.SelectedIndex == -1)
            {
                OriginTypeComboBox.SelectedIndex = 0;
            }
        }
        #endregion
    }

}
