/*
 * Event handlers and setup routines for an export form. Most buttons open a modal child dialog,
 * seed it from shared static state in Globals or from the form's own fields, and write the results
 * back, usually only when the dialog returns OK. The setup methods bind combo boxes to lists of
 * (display, value) tuples and leave most of them with no selection. BrowseFilesButton_Click uses
 * the format picked in CombineFileFormatComboBox to choose between a folder picker and a save
 * dialog, and to decide the extension, the filters and the output path written to
 * OutputFile1TextBox. ToggleControls switches the form between its idle state and its running
 * state.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using AMR_Engine;
using Microsoft.VisualBasic;
using TorroTec;
using NonTranslatedResources = TorroTec.Properties.Resources.NonTranslatedResources;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class ExportCALNEVIO_Data : FormTemplate
    {
        /// <summary>
        /// nameof ties this string to the class name, so renaming the class changes the module name
        /// with it.
        /// </summary>
        private static readonly string s_moduleName = nameof(ExportCALNEVIO_Data);

        private void ExportOptions_OrganismsButton_Click(object sender, EventArgs e)
        {
            // The organism array is treated as 1-based, and UBound(...,1) returns its highest
            // index. If it holds exactly one entry, at index 1, whose code is "ALL", it is
            // replaced by a one-slot array whose UBound is 0. The dialog then starts from an empty
            // selection rather than from the "ALL" placeholder.
            if (Information.UBound(Globals.s_analysisOrganisms, 1) == 1 && Globals.s_analysisOrganisms[1].Code == "ALL")
            {
                Globals.s_analysisOrganisms = new TorroTec.Organism[1];
            }

            // The dialog opens in multi-select mode and is initialised with the current organisms
            // and the user's grouping flag.
            using (var selectOrganismsForm = new SelectOrganismsForm(SelectOrganismsForm.FormModeOptions.MultiSelect))
            {
                selectOrganismsForm.InitializeOrganismList(Globals.s_analysisOrganisms, Globals.Analysis.GroupOrganismsUser);
                if (FormHelper.ShowModalChild(this, selectOrganismsForm) == DialogResult.OK)
                {
                    // Both globals are overwritten only on OK. After a cancel they keep their
                    // earlier values, but the "ALL" reset above has already taken effect.
                    selectOrganismsForm.RetrieveFormOptions(ref Globals.s_analysisOrganisms, ref Globals.Analysis.GroupOrganismsUser);
                }
            }
        }

        private void ExportOptions_IsolatesButton_Click(object sender, EventArgs e)
        {
            using (var isolateCriteriaForm = new IsolateCriteriaList())
            {
                // C# cannot pass properties by ref, so the four properties are copied into locals.
                // GetIsolateCriteria can then update the locals, and their values are written back
                // to the properties before the dialog is shown.
                var tempRefParam = ExportLabFieldNames;
                var tempRefParam2 = ExportFieldTypes;
                var tempRefParam3 = ExportFieldLengths;
                var tempRefParam4 = ExportFieldDescriptions;
                isolateCriteriaForm.GetIsolateCriteria(ref tempRefParam, ref tempRefParam2, ref tempRefParam3, ref tempRefParam4);
                ExportLabFieldNames = tempRefParam;
                ExportFieldTypes = tempRefParam2;
                ExportFieldLengths = tempRefParam3;
                ExportFieldDescriptions = tempRefParam4;
                // The dialog result is not checked, so the abridged criteria below are rebuilt
                // after every close, whether the user chose OK or Cancel.
                FormHelper.ShowModalChild(this, isolateCriteriaForm);
            }

            // Regenerates Globals.s_drugCriteriaAbridged from Globals.s_drugCriteria, so the two
            // stay in step after any edit made in the dialog.
            modAnalysisRoutines.ParseDrugCriteriaAbridged(ref Globals.s_drugCriteria, ref Globals.s_drugCriteriaAbridged);
        }

        private void ExportOptions_OnePerPatientButton_Click(object sender, EventArgs e)
        {
            // The configuration dialog starts from the current analysis options and replaces them
            // only when it returns OK.
            using (var onePerPatientConfiguration = new OnePerPatientConfiguration(Globals.s_analysisOptions))
            {
                if (FormHelper.ShowModalChild(this, onePerPatientConfiguration) == DialogResult.OK)
                {
                    Globals.s_analysisOptions = onePerPatientConfiguration.RetrieveResults();
                }
            }
        }

        private void SetupEARSNet_Options()
        {
            EARSNetDataYearComboBox.DisplayMember = "Item1";
            EARSNetDataYearComboBox.ValueMember = "Item2";
            var years = new List<Tuple<string, int>>();
            // The loop counts down from the breakpoint table revision year to 2025 inclusive, so
            // the newest year is listed first. If the constant is two above 2025, three entries
            // appear. If it is below 2025, the list is empty.
            for (int year = AMR_Engine.Constants.BreakpointTableRevisionYear, loopTo = 2025; year >= loopTo; year -= 1)
            {
                // The text shown is the EUCAST guideline name followed by the year, and the bound
                // value is the integer year.
                years.Add(new Tuple<string, int>($"{AMR_Engine.Antibiotic.GuidelineNames.EUCAST} {year.ToInvariant()}", year));
            }

            EARSNetDataYearComboBox.DataSource = years;
            // Setting the data source selects the first item, so the index is reset to -1 to leave
            // no year chosen.
            EARSNetDataYearComboBox.SelectedIndex = -1;
        }

        private void SetupEarsVet_Options()
        {
            int minYear = 2016;
            int maxYear = DateTime.Now.Year;
            // The combo box gets one integer per year, ascending, from minYear up to and including
            // the current calendar year.
            for (int year = minYear, loopTo = maxYear; year <= loopTo; year += 1)
            {
                EV_DataYearComboBox.Items.Add(year);
            }

            EV_DataYearComboBox.SelectedIndex = -1;
            var evPartners = new List<Tuple<string, string>>();
            // The connection string is built from the application code path plus the EARS-Vet
            // database file name.
            using (var conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString($"{Globals.s_applicationCodePath}{EARS_Vet.Constants.EARS_Vet_Database}", false)))
            {
                using (var cmd = new SQLiteCommand("SELECT [CALNEVIO Code], [Description] FROM [EV_PARTNER] ORDER BY [Description]", conn))
                {
                    conn.Open();
                    using (var dr = cmd.ExecuteReader())
                    {
                        // Each row becomes a (code, description) pair. The query's ORDER BY means
                        // the list is already sorted by description.
                        while (dr.Read())
                        {
                            string calnevioCode = DatabaseHelper.NullSafeString(dr["CALNEVIO Code"]);
                            string description = DatabaseHelper.NullSafeString(dr["Description"]);
                            evPartners.Add(new Tuple<string, string>(calnevioCode, description));
                        }
                    }
                }
            }

            // The description is displayed and the CALNEVIO code is the stored value.
            EV_PartnerComboBox.DisplayMember = "Item2";
            EV_PartnerComboBox.ValueMember = "Item1";
            EV_PartnerComboBox.DataSource = evPartners;
            EV_PartnerComboBox.SelectedIndex = -1;
        }

        private void SetupINFECT_AMR_Options()
        {
            // The first entry shows "None" and has an empty value, so SelectedIndex 0 below means
            // that no region field is chosen.
            var none = new Tuple<string, string>(TorroTec_Resources.Resources.None, string.Empty);
            INFECT_AMR_RegionComboBox.DisplayMember = "Item1";
            INFECT_AMR_RegionComboBox.ValueMember = "Item2";
            var whoRegions = new List<Tuple<string, string>> { none };
            // Skip(1) passes over the first element of the lab data fields. Only TEXT fields whose
            // category is Location or Other are kept, and the ?? "" comparisons treat a null on
            // either side as an empty string. Each kept field shows its translated description and
            // carries its database column name as the value.
            foreach (DataField ldf in Globals.s_labDataFields.Skip(1).Where(ldf => ((ldf.Category ?? "") == (DataFieldSections.Location ?? "") || (ldf.Category ?? "") == (DataFieldSections.Other ?? "")) && ldf.dbType == "TEXT"))
            {
                whoRegions.Add(new Tuple<string, string>(DynamicTranslator.DataField(ldf.Description), ldf.dbName));
            }

            INFECT_AMR_RegionComboBox.DataSource = whoRegions;
            INFECT_AMR_RegionComboBox.SelectedIndex = 0;
        }

        private void BrowseFilesButton_Click(object eventSender, EventArgs eventArgs)
        {
            // SelectedItem is unboxed to a KeyValuePair, so a format must already be selected. The
            // pair's Value is the format code that the rest of this method compares against.
            var file = (System.Collections.Generic.KeyValuePair<string, string>)CombineFileFormatComboBox.SelectedItem;
            _combineFileFormat = file.Value;
            string extension = string.Empty;
            string initialDirectory = Globals.s_applicationDataPathCurrent;
            // The comparisons below give csv or txt to fixed groups of formats. CALNEVIO and
            // CAPTURA take their extension from the output type combo box, and CALTELIO_Study gets
            // xlsx. Any format not listed leaves extension empty, so the default text filters are
            // kept.
            string format = _combineFileFormat ?? "";
            if (format == (DataFileFormats.EARSNetCAESAR ?? "") || format == (DataFileFormats.WHO_IndividualStudy ?? "") || format == (DataFileFormats.AMRIS ?? "") || format == (DataFileFormats.INFECT_AMR ?? ""))
            {
                extension = "csv";
            }
            else if (format == (DataFileFormats.GLASS_Fungi ?? "") || format == (DataFileFormats.PAHO_ReLAVRA ?? "") || format == (DataFileFormats.Text ?? "") || format == (DataFileFormats.EARSVet ?? ""))
            {
                extension = "txt";
            }
            else if (format == (DataFileFormats.CALNEVIO ?? "") || format == (DataFileFormats.CAPTURA ?? ""))
            {
                // For CALNEVIO and CAPTURA the extension comes from the output file type combo box,
                // with the leading dot removed.
                extension = ((System.Collections.Generic.KeyValuePair<string, string>)OutputFileTypeComboBox.SelectedItem).Value.Replace(".", string.Empty);
            }
            else if (format == (DataFileFormats.CALTELIO_Study ?? ""))
            {
                extension = "xlsx";
            }
            else if (format == (DataFileFormats.GARRARIX ?? ""))
            {
                // GARRARIX sets no extension, only a starting folder under the output path.
                initialDirectory = Path.GetFullPath($"{Globals.s_applicationOutputPathCurrent}GARRARIX\\");
            }

            try
            {
                Cursor = Cursors.WaitCursor;
                // GARRARIX output is a folder, not a single file, so this branch shows a folder
                // picker instead of a save dialog.
                if ((_combineFileFormat ?? "") == (DataFileFormats.GARRARIX ?? ""))
                {
                    using (var dlg = new SelectFolderDialog(initialDirectory, TorroTec_Resources.Resources.PleaseChooseAnEmptyDirectory, true))
                    {
                        DialogResult result;
                        do
                        {
                            result = FormHelper.ShowModalChild(this, dlg);
                            // GARRARIX output goes to a folder that must be empty; choosing a
                            // non-empty one shows a message and reopens the dialog by forcing a
                            // result that is neither OK nor Cancel.
                            if (result == DialogResult.OK && Directory.EnumerateFiles(dlg.SelectedPath).Any())
                            {
                                MessageBox.Show(TorroTec_Resources.Resources.PleaseChooseAnEmptyDirectoryYouMayAlsoCreateANewDirectoryToUse, TorroTec_Resources.Resources.TheOutputDirectoryMustBeEmpty);
                                result = DialogResult.Ignore;
                            }
                        }
                        while (!(result == DialogResult.OK || result == DialogResult.Cancel));
                        // Only OK writes the chosen folder. Cancel leaves the output text box
                        // unchanged.
                        if (result == DialogResult.OK)
                        {
                            OutputFile1TextBox.Text = Path.GetFullPath(dlg.SelectedPath);
                        }
                    }

                    // The folder branch returns here so the save-file dialog below is never shown
                    // for GARRARIX; the finally block still restores the cursor.
                    return;
                }

                using (var saveFileDialog = GenerateDefaultSaveFileDialog(initialDirectory))
                {
                    // Turns off the overwrite prompt that GenerateDefaultSaveFileDialog enables,
                    // so picking an existing file asks no question here.
                    saveFileDialog.OverwritePrompt = false;
                    // When no extension was set, the dialog keeps the default "Text files" and
                    // "All files" filters and the txt DefaultExt.
                    if (!string.IsNullOrEmpty(extension) && !string.IsNullOrEmpty(_combineFileFormat))
                    {
                        if ((_combineFileFormat ?? "") == (DataFileFormats.CALNEVIO ?? "") || (_combineFileFormat ?? "") == (DataFileFormats.CAPTURA ?? ""))
                        {
                            // Three fixed entries are placed before the two default ones, giving
                            // five filters: 1 sqlite, 2 dbf, 3 accdb, 4 text files, 5 all files.
                            // FilterIndex is 1-based.
                            saveFileDialog.Filter = $"{NonTranslatedResources.CALNEVIO} {NonTranslatedResources.SQLite} (*.sqlite)|*.sqlite|{NonTranslatedResources.CALNEVIO} {NonTranslatedResources.dBASE} (*.dbf)|*.dbf|{NonTranslatedResources.Access} (*.accdb)|*.accdb|{saveFileDialog.Filter}";
                            switch (extension ?? "")
                            {
                                case "sqlite":
                                    {
                                        saveFileDialog.FilterIndex = 1;
                                        break;
                                    }

                                case "dbf":
                                    {
                                        saveFileDialog.FilterIndex = 2;
                                        break;
                                    }

                                case "accdb":
                                    {
                                        saveFileDialog.FilterIndex = 3;
                                        break;
                                    }

                                default:
                                    {
                                        // Any other extension preselects the fourth filter, text
                                        // files.
                                        saveFileDialog.FilterIndex = 4;
                                        break;
                                    }
                            }
                        }
                        else if ((_combineFileFormat ?? "") == (DataFileFormats.CALTELIO_Study ?? "") || (_combineFileFormat ?? "") == (DataFileFormats.GARRARIX ?? ""))
                        {
                            // The filter list is replaced with this single entry, so no text or
                            // all-files choices are offered.
                            saveFileDialog.Filter = $"{_combineFileFormat}|*.{extension}";
                        }
                        else
                        {
                            // The format's own entry is placed first, ahead of the default
                            // filters, so FilterIndex 1 selects it.
                            saveFileDialog.Filter = $"{_combineFileFormat}|*.{extension}|{saveFileDialog.Filter}";
                        }

                        saveFileDialog.DefaultExt = extension;
                    }

                    if (saveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        string filePath = Path.GetDirectoryName(saveFileDialog.FileName);
                        string fileName = Path.GetFileName(saveFileDialog.FileName);
                        // The concatenation is empty only when both the directory and the file
                        // name are empty.
                        if (!string.IsNullOrEmpty(filePath + fileName))
                        {
                            // The directory and file name are rejoined with a backslash and
                            // normalised to an absolute path.
                            OutputFile1TextBox.Text = Path.GetFullPath($"{filePath}\\{fileName}");
                        }

                        if ((_combineFileFormat ?? "") == (DataFileFormats.CALNEVIO ?? "") || (_combineFileFormat ?? "") == (DataFileFormats.CAPTURA ?? ""))
                        {
                            // The filter choice is mapped back to the output type combo box by
                            // position. For example, picking the dbf filter (index 2) sets
                            // SelectedIndex 1. Index 5, all files, leaves the combo box as it was.
                            if (saveFileDialog.FilterIndex < 5)
                            {
                                OutputFileTypeComboBox.SelectedIndex = saveFileDialog.FilterIndex - 1;
                            }
                        }
                    }
                }
            }
            finally
            {
                // Runs on every exit, including the early GARRARIX return and any exception, so
                // the wait cursor is always cleared.
                Cursor = Cursors.Arrow;
            }
        }

        private void SelectFilesButton_Click(object eventSender, EventArgs eventArgs)
        {
            // The CALNEVIO flag is true only when the combine format is CALNEVIO.
            using (var dlg = new FileSelection(_combineDataFiles, _inputDataFileFormat, Globals.s_sessionLastPath, Globals.Laboratory.LaboratoryName, Globals.Laboratory.LaboratoryCode, false, false, (_combineFileFormat ?? "") == (DataFileFormats.CALNEVIO ?? ""), Globals.s_dataFileFavorites))
            {
                if (FormHelper.ShowModalChild(this, dlg) == DialogResult.OK)
                {
                    bool dummy = false;
                    // The third ref output is received into a local and then discarded, while the
                    // other three outputs update the form's file list and the shared session
                    // state.
                    dlg.RetrieveFormOptions(ref _combineDataFiles, ref Globals.s_sessionLastPath, ref dummy, ref Globals.s_dataFileFavorites);
                }
            }

            // The list is rebuilt after every close, whether or not the user chose OK, from
            // whatever _combineDataFiles now holds.
            lstInputFiles.Items.Clear();
            lstInputFiles.DisplayMember = "Key";
            int loopTo = Information.UBound(_combineDataFiles, 1);
            // The file array is 1-based, so index 0 is skipped. Each list entry uses the file name
            // as both key and value.
            for (int i = 1; i <= loopTo; i++)
            {
                var filedir = new KeyValuePair<string, string>(_combineDataFiles[i].FileName, _combineDataFiles[i].FileName);
                lstInputFiles.Items.Add(filedir);
            }

            // Merging is possible only when at least one input file is listed.
            MergeDataFilesButton.Enabled = lstInputFiles.Items.Count > 0;
        }

        /// <summary>
        /// Passing false puts the form into its running state: the option groups are disabled, the
        /// stop button appears over Cancel, the progress labels are shown, Cancel reads "Cancel"
        /// and the wait cursor is set. Passing true reverses each of these. Both labels are cleared
        /// in both cases.
        /// </summary>
        private void ToggleControls(bool enabled)
        {
            SummaryProgressMessageLabel.Text = string.Empty;
            NumberOfRecordsLabel.Text = string.Empty;
            DataFilesGroupBox.Enabled = enabled;
            MainOpitonsGroupBox.Enabled = enabled;
            // BoundsSpecified.Location moves only the position, so the zero width and height are
            // ignored.
            StopAnalysisButton.SetBounds(Cancel_Button.Left, Cancel_Button.Top, 0, 0, BoundsSpecified.Location);
            StopAnalysisButton.Visible = !enabled;
            NumberOfRecordsLabel.Visible = !enabled;
            SummaryProgressMessageLabel.Visible = !enabled;
            // Even when enabled is true, the merge button stays off while no input files are
            // listed.
            MergeDataFilesButton.Enabled = enabled && lstInputFiles.Items.Count > 0;
            if (enabled)
            {
                Cancel_Button.Text = TorroTec_Resources.Resources.Exit1;
            }
            else
            {
                Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
            }

            // Cancel stays clickable in both states, so it can exit the form or cancel a run.
            Cancel_Button.Enabled = true;
            if (enabled)
            {
                Cursor = Cursors.Arrow;
            }
            else
            {
                Cursor = Cursors.WaitCursor;
            }
        }

        /// <summary>
        /// Returns a dialog with text and all-files filters, a txt default extension and the
        /// overwrite prompt on. A null, empty or whitespace directory falls back to the current
        /// application data path.
        /// </summary>
        private SaveFileDialog GenerateDefaultSaveFileDialog(string defaultInitialDirectory = "")
        {
            var returnValue = new SaveFileDialog() { DefaultExt = FileExtensions.Text, Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*", OverwritePrompt = true, ValidateNames = true };
            if (string.IsNullOrWhiteSpace(defaultInitialDirectory))
            {
                returnValue.InitialDirectory = Globals.s_applicationDataPathCurrent;
            }
            else
            {
                returnValue.InitialDirectory = defaultInitialDirectory;
            }

            return returnValue;
        }

        /// <summary>
        /// While the checkbox is checked, the output file box, the browse button and the file type
        /// combo are disabled, and unchecking it enables them again. The sender is cast to
        /// CheckBox, so this handler expects to be wired only to checkboxes.
        /// </summary>
        private void DHIS2Export_ExportToDHIS2Checkbox_CheckedChanged(object sender, EventArgs e)
        {
            var checkbox = (CheckBox)sender;
            OutputFile1TextBox.Enabled = !checkbox.Checked;
            BrowseFilesButton.Enabled = !checkbox.Checked;
            OutputFileTypeComboBox.Enabled = !checkbox.Checked;
        }

        /// <summary>
        /// The anchors make the whole string match only if it is four or five digits, so "1234" and
        /// "12345" pass while "123" and "A1234" fail. A single compiled instance is shared by all
        /// instances of the form.
        /// </summary>
        private static readonly Regex s_dalmeRixFacilityCodeRegex = new Regex("^\\d{4,5}$", RegexOptions.Compiled);

        /// <summary>
        /// Progress is reported as a long count, so large record totals do not overflow an int.
        /// </summary>
        private delegate void CombineReportProgressEventHandler(long progressCount);
    }

}
