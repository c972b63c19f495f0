/*
 * Reads the unmatched codes of one column from the SQLite log and turns the user's choices into
 * code dictionary entries. The constructor fills the list through LoadCodes, which also records
 * the field name that DefineButton_Click later uses to pick a definition form. After the form
 * returns, the click handler creates a missing dictionary file through EnsureDictionaryFile,
 * writes the entries, then deletes the defined codes from the log and reloads the list. Reading
 * and deleting share AddLogFilter, so both work on the same laboratory, column and, when asked,
 * run.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Lists the codes of one input column that a conversion did not understand (from the code
    /// log) and lets the user define the chosen ones: locations with BacLinkDefineLocationCode,
    /// antibiotics with BacLinkDefineAntibiotic, other fields with BacLinkDefineGenericCode
    /// against the field's valid codes. Defined codes go to the field's code dictionary and
    /// leave the log; Globals.UserHasDefinedCode tells the main window to suggest a new
    /// conversion.
    /// </summary>
    internal class ChooseNewCodeToDefine : FormTemplate
    {
        /// <summary>
        /// MultiExtended selection lets the user define several codes in one pass. Every selected
        /// item is passed to the definition form.
        /// </summary>
        private readonly ListBox CodesListBox = new ListBox { Dock = DockStyle.Fill, SelectionMode = SelectionMode.MultiExtended };
        /// <summary>
        /// With RightToLeft flow, the button added first (Close) sits at the far right and Define
        /// sits to its left.
        /// </summary>
        private readonly FlowLayoutPanel ButtonPanel = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
        private readonly Button DefineButton = new Button();
        private readonly Button CloseButton = new Button { DialogResult = DialogResult.Cancel };

        /// <summary>
        /// Column header as stored in the log. It filters every query on the log and also serves as
        /// the window title.
        /// </summary>
        private readonly string _columnHeader;
        /// <summary>
        /// When true, reads and deletes are limited to the rows of the current conversion run.
        /// </summary>
        private readonly bool _previousRunOnly;
        /// <summary>
        /// Owner for the definition dialogs. When null, this form owns them.
        /// </summary>
        private readonly Form _formInstance;
        /// <summary>
        /// Field description taken from the log during LoadCodes. It decides which definition form
        /// DefineButton_Click opens.
        /// </summary>
        private string _fieldName = string.Empty;

        public ChooseNewCodeToDefine(string columnHeader, bool displayCodesFromPreviousRunOnly, Form formInstance)
        {
            _columnHeader = columnHeader;
            _previousRunOnly = displayCodesFromPreviousRunOnly;
            _formInstance = formInstance;
            ClientSize = new Size(360, 380);
            ButtonPanel.Controls.Add(CloseButton);
            ButtonPanel.Controls.Add(DefineButton);
            // The Fill control is added before the Bottom panel. WinForms docks the later-added
            // panel first, so the list fills only the space above the buttons instead of covering
            // them.
            Controls.Add(CodesListBox);
            Controls.Add(ButtonPanel);
            // Together with DialogResult.Cancel on CloseButton, this lets Escape close the form.
            CancelButton = CloseButton;
            DefineButton.Click += DefineButton_Click;
            // Loaded in the constructor so that both the list and _fieldName are set before the
            // user can press Define.
            LoadCodes();
        }

        protected override void ApplyTranslations()
        {
            Text = _columnHeader;
            DefineButton.Text = TorroTec_Resources.Resources.Define1;
            CloseButton.Text = TorroTec_Resources.Resources.Close1;
        }

        private SQLiteConnection OpenLog()
        {
            // Opens a new connection each time. Callers wrap it in using, so it closes after each
            // query or batch of deletes.
            var conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.ApplicationPath + Globals.BacLinkLogSQLiteFileName, true));
            conn.Open();
            return conn;
        }

        private void AddLogFilter(SQLiteCommand cmd)
        {
            // Appends the WHERE clause, so it must follow the bare SELECT or DELETE text and come
            // before any further AND or ORDER BY. Values go in as parameters, so a header
            // containing quotes cannot alter the SQL.
            cmd.CommandText += $" WHERE [{BacLinkNewCodeColumnNames.LabCode}] = @labCode AND [{BacLinkNewCodeColumnNames.ColumnHeader}] = @colHeader";
            cmd.Parameters.AddWithValue("@labCode", Globals.BaclinkConfig.LaboratoryCode);
            cmd.Parameters.AddWithValue("@colHeader", _columnHeader);
            if (_previousRunOnly)
            {
                cmd.CommandText += $" AND [{BacLinkNewCodeColumnNames.RunID}] = @runID";
                // The run ID is compared as text, built from CurrentConversionID.ToString().
                cmd.Parameters.AddWithValue("@runID", Globals.CurrentConversionID.ToString());
            }
        }

        /// <summary>The column's unmatched codes, most frequent first.</summary>
        private void LoadCodes()
        {
            // Clearing first lets the method serve both the first load and the refresh after codes
            // are deleted.
            CodesListBox.Items.Clear();
            using (SQLiteConnection conn = OpenLog())
            using (var cmd = new SQLiteCommand($"SELECT [{BacLinkNewCodeColumnNames.Code}], [{BacLinkNewCodeColumnNames.FieldNameEnglish}] FROM [Unmatched_Codes]", conn))
            {
                AddLogFilter(cmd);
                // ORDER BY has to come after the filter's WHERE clause, because SQL requires that
                // order.
                cmd.CommandText += $" ORDER BY [{BacLinkNewCodeColumnNames.NumberOfIsolates}] DESC";
                using (SQLiteDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        CodesListBox.Items.Add(DatabaseHelper.NullSafeString(reader[0]));
                        // Each row overwrites this value, so the field name of the last row read
                        // is kept. When no rows are found, the value from the previous load stays.
                        _fieldName = DatabaseHelper.NullSafeString(reader[1]);
                    }
                }
            }
        }

        private void DefineButton_Click(object sender, EventArgs e)
        {
            // Items were added as strings, so the cast always succeeds. With nothing selected, the
            // handler does nothing.
            List<string> codes = CodesListBox.SelectedItems.Cast<string>().ToList();
            if (codes.Count == 0)
                return;
            Form owner = _formInstance ?? this;
            // Matches the log's field description against each field's export description.
            // FindIndex returns -1 when none matches, and only a positive index is treated as a
            // found field below.
            int fieldNumber = Array.FindIndex(Globals.BacLinkFields, f => f.ExportField.Description == _fieldName);
            string dbName = fieldNumber > 0 ? Globals.BacLinkFields[fieldNumber].ExportField.dbName : string.Empty;
            var defined = new List<string>();

            // The location check runs on the field's dbName and comes first. The antibiotic check
            // after it compares the description in _fieldName instead.
            if (dbName == CommonFields.Location.Ward)
            {
                // The form receives the stored lengths of the institution, department and location
                // type fields, together with the selected codes.
                using (var form = new BacLinkDefineLocationCode(Globals.BaclinkConfig, Globals.ApplicationCodePath, Globals.BacLinkFields[Globals.FieldNumber.Institution].ExportField.dbLength,
                    Globals.BacLinkFields[Globals.FieldNumber.Department].ExportField.dbLength, Globals.BacLinkFields[Globals.FieldNumber.LocationType].ExportField.dbLength, codes))
                {
                    // Any result other than OK leaves both the dictionary and the log unchanged.
                    if (FormHelper.ShowModalChild(owner, form, false, FormStartPosition.CenterParent) != DialogResult.OK)
                        return;
                    DataTable table = null;
                    var template = new DictionaryInfoEntry();
                    // Both values come back through ref. The table holds one row per defined code,
                    // and the template holds values shared by all rows.
                    form.RetrieveResults(ref table, ref template);
                    // The file is ensured only after the user has confirmed the form. If it cannot
                    // be created, nothing is saved and the log keeps every code.
                    if (!EnsureDictionaryFile(ref Globals.BaclinkConfig.LocationDictionary))
                        return;
                    foreach (DataRow row in table.Rows)
                    {
                        // Each row starts from the template, then its own local code, CALNEVIO
                        // code and description are set.
                        DictionaryInfoEntry entry = template;
                        entry.DictLocalCode = DatabaseHelper.NullSafeString(row[BacLinkDefineLocationCode.ColumnNames.LocalCode]);
                        entry.DictCalnevioCode = DatabaseHelper.NullSafeString(row[BacLinkDefineLocationCode.ColumnNames.CALNEVIO_Code]);
                        entry.DictFullText = DatabaseHelper.NullSafeString(row[BacLinkDefineLocationCode.ColumnNames.Description]);
                        ImportRoutines.SaveCodeToDictionary(ref Globals.BaclinkConfig.LocationDictionary, ref entry);
                        // Only codes saved here are later removed from the log.
                        defined.Add(entry.DictLocalCode);
                    }
                }
            }
            else if (_fieldName == "Antibiotic")
            {
                // The form receives the configuration, all fields, the antibiotic table and the
                // selected codes.
                using (var form = new BacLinkDefineAntibiotic(Globals.BaclinkConfig, Globals.BacLinkFields, Globals.AntibioticsTable, codes))
                {
                    if (FormHelper.ShowModalChild(owner, form, false, FormStartPosition.CenterParent) != DialogResult.OK)
                        return;
                    int testMethod = -1;
                    if (!EnsureDictionaryFile(ref Globals.BaclinkConfig.AntibioticDictionary))
                        return;
                    foreach (DataRow row in form.RetrieveResults(ref testMethod).Rows)
                    {
                        var entry = new DictionaryInfoEntry
                        {
                            DictLocalCode = DatabaseHelper.NullSafeString(row[BacLinkDefineAntibiotic.ColumnNames.LocalCodeColumnHeader]),
                            DictCalnevioCode = DatabaseHelper.NullSafeString(row[BacLinkDefineAntibiotic.ColumnNames.AbxCodeColumnHeader]),
                            DictCalnevioAntibioticName = DatabaseHelper.NullSafeString(row[BacLinkDefineAntibiotic.ColumnNames.AbxNameColumnHeader]),
                            DictFullText = DatabaseHelper.NullSafeString(row[BacLinkDefineAntibiotic.ColumnNames.AbxNameColumnHeader])
                        };
                        ImportRoutines.SaveCodeToDictionary(ref Globals.BaclinkConfig.AntibioticDictionary, ref entry);
                        defined.Add(entry.DictLocalCode);
                    }
                }
            }
            else if (fieldNumber > 0)
            {
                using (var form = new BacLinkDefineGenericCode(codes, AvailableCodes(fieldNumber, dbName), DynamicTranslator.DataField(_fieldName)))
                {
                    if (FormHelper.ShowModalChild(owner, form, false, FormStartPosition.CenterParent) != DialogResult.OK)
                        return;
                    // Rows without a CALNEVIO code are dropped. Those codes are not saved and stay
                    // in the log for a later pass.
                    var entries = form.RetrieveResults().Rows.Cast<DataRow>()
                        .Select(row => new DictionaryInfoEntry
                        {
                            DictLocalCode = DatabaseHelper.NullSafeString(row[BacLinkDefineGenericCode.ColumnNames.LocalCodeColumnHeader]),
                            DictCalnevioCode = DatabaseHelper.NullSafeString(row[BacLinkDefineGenericCode.ColumnNames.CodeColumnHeader]),
                            DictFullText = DatabaseHelper.NullSafeString(row[BacLinkDefineGenericCode.ColumnNames.DescriptionColumnHeader])
                        })
                        .Where(entry => !string.IsNullOrEmpty(entry.DictCalnevioCode)).ToList();
                    // The codes count as defined only when the save reports success. A false
                    // result leaves them all in the log.
                    if (SaveToFieldDictionary(fieldNumber, dbName, entries))
                        defined.AddRange(entries.Select(entry => entry.DictLocalCode));
                }
            }

            // When nothing was defined, the flag for the main window stays as it was and the list
            // is not reloaded.
            if (defined.Count == 0)
                return;
            Globals.UserHasDefinedCode = true;
            using (SQLiteConnection conn = OpenLog())
            {
                foreach (string code in defined)
                {
                    // Each code gets its own DELETE, using the same filter as the load plus the
                    // code. When the view is limited to the previous run, rows of other runs
                    // remain.
                    using (var cmd = new SQLiteCommand("DELETE FROM [Unmatched_Codes]", conn))
                    {
                        AddLogFilter(cmd);
                        cmd.CommandText += $" AND [{BacLinkNewCodeColumnNames.Code}] = @code";
                        cmd.Parameters.AddWithValue("@code", code);
                        cmd.ExecuteNonQuery();
                    }
                }
            }
            // Reloading drops the deleted codes from the list and refreshes _fieldName.
            LoadCodes();
        }

        /// <summary>Creates the dictionary file when it does not exist yet (false: it could not be created).</summary>
        private static bool EnsureDictionaryFile(ref DictionaryInfo dictionary)
        {
            bool exists = false, invalid = false;
            // Returns true as soon as the file exists. Otherwise control passes to creation.
            if (modDatabaseRoutines.FileExists(dictionary.DictFilePath, dictionary.DictFileName, ref exists, ref invalid))
                return true;
            var mode = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
            // CreateUserCodeFile may ask the user and show a save dialog. Declining, cancelling or
            // an invalid path returns false.
            return CodeFileLibrary.CreateUserCodeFile(ref dictionary, ref mode, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
        }

        /// <summary>The CALNEVIO codes a local code of the field may stand for, with their names.</summary>
        private static List<Tuple<string, string>> AvailableCodes(int fieldNumber, string dbName)
        {
            if (dbName == CommonFields.Specimen.SpecimenType)
                return Globals.CalnevioSpecimens.Skip(1).Select(s => Tuple.Create(s.SpecimenCode, s.SpecimenName)).ToList();
            if (dbName == CommonFields.Microbiology.Organism)
                return Globals.CalnevioOrganisms.Skip(1).Select(o => Tuple.Create(o.CalnevioOrganismCode, o.CalnevioOrganismName)).ToList();
            // Other fields: the entries of the field's code list
            string tempPath = Globals.TemporaryFilesPath, tempFile = Globals.ValidEntriesTempFile;
            // A one-slot array whose slot 0 stays empty, which is why Skip(1) below drops it. If
            // the configuration file is missing, RetrieveUserCodes leaves the array as is and the
            // result is an empty list.
            var entries = new DictionaryInfoEntry[1];
            bool importCodes = true, codeConfiguration = false;
            // Code list mode with importing on and code configuration off. Entries come from the
            // section for TABLE lists, or from the external file for FILE lists. The call also
            // rewrites the field's CodeList settings.
            CodeFileLibrary.RetrieveUserCodes(fieldNumber, CodeListDictionaryConfiguration.FormModes.CodeList, ref tempPath, ref tempFile, ref entries, ref importCodes, ref codeConfiguration);
            return entries.Skip(1).Select(entry => Tuple.Create(entry.DictCalnevioCode, entry.DictFullText)).ToList();
        }

        /// <summary>
        /// Adds the entries to the field's code dictionary: the specimen or organism dictionary
        /// file, a dictionary file of the field, or the field's dictionary kept with the
        /// configuration. False when the dictionary file could not be created.
        /// </summary>
        private static bool SaveToFieldDictionary(int fieldNumber, string dbName, List<DictionaryInfoEntry> entries)
        {
            // The && binds before ||, so the method fails only when the field is specimen or
            // organism and that field's own dictionary file cannot be created.
            if (dbName == CommonFields.Specimen.SpecimenType && !EnsureDictionaryFile(ref Globals.BaclinkConfig.SpecimenDictionary)
                || dbName == CommonFields.Microbiology.Organism && !EnsureDictionaryFile(ref Globals.BaclinkConfig.OrganismDictionary))
                return false;
            for (int i = 0; i < entries.Count; i++)
            {
                DictionaryInfoEntry entry = entries[i];
                // Specimen and organism entries go to their dictionaries in the configuration.
                // Other fields are written here only when their dictionary type is FILE.
                if (dbName == CommonFields.Specimen.SpecimenType)
                    ImportRoutines.SaveCodeToDictionary(ref Globals.BaclinkConfig.SpecimenDictionary, ref entry);
                else if (dbName == CommonFields.Microbiology.Organism)
                    ImportRoutines.SaveCodeToDictionary(ref Globals.BaclinkConfig.OrganismDictionary, ref entry);
                else if (Globals.BacLinkFields[fieldNumber].ExportField.CodeDictionary.DictListType == "FILE")
                    ImportRoutines.SaveCodeToDictionary(ref Globals.BacLinkFields[fieldNumber].ExportField.CodeDictionary, ref entry);
            }
            // These three cases are fully handled by the loop above. All other fields fall through
            // to the configuration section.
            if (dbName == CommonFields.Specimen.SpecimenType || dbName == CommonFields.Microbiology.Organism || Globals.BacLinkFields[fieldNumber].ExportField.CodeDictionary.DictListType == "FILE")
                return true;

            // The dictionary kept with the configuration: its section is rewritten with the
            // earlier entries and the new ones.
            string tempPath = Globals.TemporaryFilesPath, tempFile = Globals.ValidEntriesTempFile;
            // RetrieveUserCodes keeps this section's entries only when its type is TABLE, because
            // code configuration is off here.
            var existing = new DictionaryInfoEntry[1];
            bool importCodes = true, codeConfiguration = false;
            CodeFileLibrary.RetrieveUserCodes(fieldNumber, CodeListDictionaryConfiguration.FormModes.CodeDictionary, ref tempPath, ref tempFile, ref existing, ref importCodes, ref codeConfiguration);
            // The old section is removed and the merged one appended. For example, slot 0 plus two
            // earlier codes plus one new entry gives a four-slot array, and slots 1 to 3 are
            // written.
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, dbName,
                Globals.BacLinkFields[fieldNumber].ExportField.CodeDictionary, existing.Concat(entries).ToArray());
            // Outside the configuration editor the configuration is saved at once.
            if (Globals.ConfigurationStatus != "CONFIGURATION")
                BacLinkConfigurationLibrary.SaveConfigurationFile(Globals.BaclinkConfig, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, Globals.TemporaryFilesPath + Globals.ValidEntriesTempFile);
            // Returns true even when the configuration file is not saved at once.
            return true;
        }
    }
}
