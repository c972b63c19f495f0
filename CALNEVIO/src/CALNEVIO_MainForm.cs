/*
 * Runs the main window of an interactive session. Its menu handlers open modal child windows to
 * pick or configure a laboratory, create, check and open data files for data entry, run analyses
 * and show help. Many handlers then call SetMenuVisibility so the menus and caption match whether
 * a configuration file is loaded; data entry and analysis hide all four menus while their window
 * is open. The recent data files live in the 1-based global arrays s_previousDataFilePaths and
 * s_previousDataFileNames, slots 1 to 4. IncludeRecentDataFile reorders them and saves them to the
 * user settings, then DisplayRecentDataFiles drops missing files and refreshes the four menu
 * items. Three busy flags stop a repeated click from starting a second run of the same handler
 * while one is in progress.
 */
using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The main window of an interactive run (old VB MDICalnevio): File (laboratories, programme
    /// laboratories, preferences, exit), Data entry, Data analysis and Help. On load it opens the
    /// laboratory selection.
    /// </summary>
    public partial class CALNEVIO_MainForm
    {
        /// <summary>
        /// Passed with the method name to SystemErrorHandler, so a reported error names the window
        /// and method it came from.
        /// </summary>
        private const string ModuleName = "CALNEVIO_MainForm";

        /// <summary>
        /// Set while NewDataFileMenuItem_Click runs and cleared in its finally block, so an early
        /// return or an exception cannot leave it set.
        /// </summary>
        private bool _gettingNewDataFile;
        /// <summary>
        /// Guards only OpenDataFileMenuItem_Click; the recent-file items and
        /// ModifyDataFileStructureMenuItem_Click do not check it.
        /// </summary>
        private bool _gettingDataFile;
        /// <summary>
        /// Set for the whole of CreateNewLabSpecial and cleared in its finally block, including
        /// after a cancelled description form.
        /// </summary>
        private bool _creatingNewLabSpecial;

        #region Recent data files
        /// <summary>
        /// Rebuilds the four recent-file entries, keeping only files that still exist and moving
        /// later entries up; the global lists are rewritten too, so a missing file is forgotten.
        /// </summary>
        private void DisplayRecentDataFiles()
        {
            // Length 5 so that indexes 1 to 4 line up with the 1-based global lists; slot 0 is
            // never filled, and slots that stay null become empty strings below.
            var tempPaths = new string[5];
            var tempNames = new string[5];
            int count = 0;

            // Each pass hides item i-1 but can only show item count-1, which is never above i-1,
            // so a later pass never hides an item shown earlier. For example, if slot 2 is
            // missing, slots 1 and 3 show as items 0 and 1, labelled 1 and 2, and slot 3 moves up
            // to slot 2.
            for (int i = 1; i <= 4; i++)
            {
                _recentDataFileMenuItems[i - 1].Visible = false;
                // The path and name are joined without a separator, so a stored path must already
                // end with one; an empty name or a file that no longer exists is skipped.
                if (!string.IsNullOrEmpty(Globals.s_previousDataFileNames[i]) && File.Exists(Globals.s_previousDataFilePaths[i] + Globals.s_previousDataFileNames[i]))
                {
                    count++;
                    tempPaths[count] = Globals.s_previousDataFilePaths[i];
                    tempNames[count] = Globals.s_previousDataFileNames[i];
                    // The leading & makes the entry's number its keyboard access key in the menu.
                    _recentDataFileMenuItems[count - 1].Text = "&" + count + " " + tempPaths[count] + tempNames[count];
                    _recentDataFileMenuItems[count - 1].Visible = true;
                }
            }

            for (int i = 1; i <= 4; i++)
            {
                // Writing back the compacted lists drops missing files from the globals; the user
                // settings are not written here, only in IncludeRecentDataFile.
                Globals.s_previousDataFilePaths[i] = tempPaths[i] ?? string.Empty;
                Globals.s_previousDataFileNames[i] = tempNames[i] ?? string.Empty;
            }

            // The separator shows only when at least one recent file is listed, so an empty list
            // leaves no stray line in the menu.
            RecentDataFilesSeparator.Visible = count > 0;
        }

        /// <summary>
        /// Moves the file to the top of the recent list (no repeats, compared without case, at most
        /// four) and stores the list in the user settings, where LoadApplicationSettings reads it.
        /// </summary>
        private void IncludeRecentDataFile(string recentPath, string recentFile)
        {
            // The new file always takes slot 1; the older entries follow in their previous order.
            var tempPaths = new string[5];
            var tempNames = new string[5];
            tempPaths[1] = recentPath;
            tempNames[1] = recentFile;
            int count = 1;

            // The new file is compared against each old path and name without regard to case.
            // Reopening C from A, B, C, D gives C, A, B, D; a new file E gives E, A, B, C, because
            // the loop stops at four and D is dropped.
            for (int i = 1; i <= 4; i++)
            {
                string previous = Globals.s_previousDataFilePaths[i] + Globals.s_previousDataFileNames[i];
                if (previous != string.Empty && !string.Equals(recentPath + recentFile, previous, StringComparison.OrdinalIgnoreCase))
                {
                    count++;
                    tempPaths[count] = Globals.s_previousDataFilePaths[i];
                    tempNames[count] = Globals.s_previousDataFileNames[i];
                    if (count == 4) break;
                }
            }

            // Only slots with a nonempty name reach the settings collection, so empty slots are
            // not saved.
            var recentDataFiles = new StringCollection();
            for (int i = 1; i <= 4; i++)
            {
                Globals.s_previousDataFilePaths[i] = tempPaths[i] ?? string.Empty;
                Globals.s_previousDataFileNames[i] = tempNames[i] ?? string.Empty;
                if (Globals.s_previousDataFileNames[i] != string.Empty)
                {
                    recentDataFiles.Add(Globals.s_previousDataFilePaths[i] + Globals.s_previousDataFileNames[i]);
                }
            }
            // The settings are saved before DisplayRecentDataFiles prunes missing files, so a file
            // deleted from disk stays in the saved list until this method runs again.
            Properties.Settings.Default.RecentDataFiles = recentDataFiles;
            Properties.Settings.Default.Save();

            // Refreshes the menu items from the lists just rebuilt, and drops any entry whose file
            // no longer exists.
            DisplayRecentDataFiles();
        }
        #endregion

        #region Program initialization
        /// <summary>
        /// Load handler: maximizes the window, shows the recent files, sets the menus, then opens
        /// the laboratory selection as a modal child.
        /// </summary>
        private void CALNEVIO_MainForm_Load(object sender, EventArgs e)
        {
            try
            {
                // Maximized before anything else, so the laboratory selection opens over the
                // full-size main window.
                WindowState = FormWindowState.Maximized;
                DisplayRecentDataFiles();

                // Menus and caption are set before the laboratory selection, so they match any
                // configuration already loaded.
                SetMenuVisibility();

                // The selection window is disposed when the using block ends; the laboratory it
                // loads is read later through Globals.Laboratory.
                using (var selectLaboratory = new SelectLaboratory())
                {
                    FormHelper.ShowModalChild(this, selectLaboratory);
                }
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                // An exception is reported through the shared handler, and the main window stays
                // open.
                modMiscellaneous.SystemErrorHandler(ex, "CALNEVIO_MainForm_Load", ModuleName, false, ref userCancel);
            }
        }
        #endregion

        #region Menu visibility
        /// <summary>
        /// False hides all four menus (while a data entry or analysis window is open). True shows
        /// File and Help always, and Data entry, Data analysis and every modify/update laboratory
        /// item only when a configuration file is loaded. The caption names the laboratory.
        /// </summary>
        public void SetMenuVisibility(bool turnMenusOn = true)
        {
            try
            {
                // A configuration counts as loaded when the laboratory's configuration file name
                // is not null or empty.
                bool configFileDefined = !string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile);

                // Hiding changes only the four top-level menus; the item-level visibility set
                // below keeps its last value until menus are turned on again.
                if (!turnMenusOn)
                {
                    FileMenu.Visible = false;
                    DataEntryMenu.Visible = false;
                    DataAnalysisMenu.Visible = false;
                    HelpMenu.Visible = false;
                }
                else
                {
                    FileMenu.Visible = true;
                    DataEntryMenu.Visible = configFileDefined;
                    DataAnalysisMenu.Visible = configFileDefined;
                    HelpMenu.Visible = true;

                    // These items sit inside the File menu, which stays visible, so they need
                    // their own visibility tied to a loaded configuration.
                    ModifyLaboratoryMenuItem.Visible = configFileDefined;
                    UpdateLabEucastMenuItem.Visible = configFileDefined;
                    foreach (var item in _updateProgrammeLabMenuItems)
                    {
                        item.Visible = configFileDefined;
                    }
                }

                // With a laboratory loaded the caption reads the software title, a dash and the
                // laboratory name; otherwise it is the title alone.
                Text = configFileDefined
                    ? string.Format("{0} - {1}", CALNEVIO_Main.GetSoftwareTitle(), Globals.Laboratory.LaboratoryName)
                    : CALNEVIO_Main.GetSoftwareTitle();
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                // Errors are reported, and the menus keep whatever visibility was already set
                // before the exception.
                modMiscellaneous.SystemErrorHandler(ex, "SetMenuVisibility", ModuleName, false, ref userCancel);
            }
        }
        #endregion

        #region File menu: laboratories
        private void NewLaboratoryMenuItem_Click(object sender, EventArgs e)
        {
            // A default laboratory is created, then configured.
            modConfigurationRoutines.CreateNewLabDefault();
            // The same configuration window and menu refresh as Modify laboratory, but on a
            // laboratory just reset to defaults.
            ShowModifyLaboratory();
        }

        private void OpenLaboratoryMenuItem_Click(object sender, EventArgs e)
        {
            using (var selectLaboratory = new SelectLaboratory())
            {
                FormHelper.ShowModalChild(this, selectLaboratory);
            }
            // Called after the selection closes, so the menus and caption follow the laboratory
            // just chosen, or the one still loaded if the user cancelled.
            SetMenuVisibility();
        }

        private void ModifyLaboratoryMenuItem_Click(object sender, EventArgs e)
        {
            // The configuration window deletes the session's code lists when it closes: read again, as the VB twin's did
            modConfigurationRoutines.ReadConfigurationFile();
            // The configuration file is read first, so the configuration window opens on the saved
            // state.
            ShowModifyLaboratory();
        }

        /// <summary>
        /// Shared by the new-laboratory and modify-laboratory items; the menus are refreshed after
        /// the window closes, because it can change the configuration file.
        /// </summary>
        private void ShowModifyLaboratory()
        {
            using (var modifyLaboratory = new ModifyLaboratory())
            {
                FormHelper.ShowModalChild(this, modifyLaboratory);
            }
            SetMenuVisibility();
        }

        /// <summary>
        /// Updates the loaded laboratory's configuration, then refreshes the menus and caption.
        /// </summary>
        private void UpdateLabEucastMenuItem_Click(object sender, EventArgs e)
        {
            // Updates the current configuration file, found in the configuration folder.
            string configurationFile = Globals.Laboratory.ConfigurationFile;
            // Both arguments are passed by reference, so the call can change the configuration
            // folder global and the local copy of the file name, while
            // Globals.Laboratory.ConfigurationFile itself is not passed.
            modConfigurationRoutines.UpdateLabEUCAST(ref Globals.s_applicationConfigPath, ref configurationFile);
            SetMenuVisibility();
        }

        /// <summary>
        /// Creates (or, with update, completes the loaded) laboratory of one type; the configuration
        /// window opens only when the laboratory was made and the user wants to review it.
        /// </summary>
        private void CreateSpecialLab(string labType, bool update)
        {
            // Stays false unless CreateNewLabSpecial saves a laboratory and the user asks to
            // review it.
            bool labCreated = false;
            CreateNewLabSpecial(labType, update, ref labCreated);
            if (labCreated)
            {
                using (var modifyLaboratory = new ModifyLaboratory())
                {
                    FormHelper.ShowModalChild(this, modifyLaboratory);
                }
            }
            // Runs whether or not a laboratory was made, so the menus always follow the current
            // state.
            SetMenuVisibility();
        }

        /// <summary>
        /// Returns true only when the routine for labType succeeds and the configuration is saved.
        /// gotoConfigScreen is written only in that case and otherwise keeps the caller's value.
        /// </summary>
        private bool CreateNewLabSpecial(string labType, bool update, ref bool gotoConfigScreen)
        {
            // A second call while one is running does nothing.
            if (_creatingNewLabSpecial) return false;
            _creatingNewLabSpecial = true;

            try
            {
                // Stays null when update is true, because the description form, the only place
                // that fills it, is skipped.
                FileNameInfo[] dataFiles = null;
                // With update, no new laboratory is created and no description is asked; the
                // chosen routine works on the laboratory already loaded.
                if (!update)
                {
                    // The EARS-Net, Elretia and GLASS routines build their default laboratory
                    // themselves; the laboratory from data builds its fields from the data; the
                    // other programme routines add to a default laboratory made here.
                    if (labType == SpecialLabTypes.LabFromData)
                    {
                        // The laboratory from data goes through CreateNewLabDefault with the two
                        // arguments shown, instead of the no-argument default used for the other
                        // programme types.
                        modConfigurationRoutines.CreateNewLabDefault(false, true);
                    }
                    else if (labType == SpecialLabTypes.EARS_Net_CAESAR_Lab || labType == SpecialLabTypes.ElretiaLab || labType == SpecialLabTypes.GLASS_AMR)
                    {
                        // The file name is cleared first, so the laboratory being built is not
                        // tied to the configuration file loaded before.
                        Globals.Laboratory.ConfigurationFile = string.Empty;
                        modConfigurationRoutines.InitializeLaboratory(false);
                    }
                    else
                    {
                        // Every labType not named above, including one that none of the routines
                        // below handles, starts from the default laboratory.
                        modConfigurationRoutines.CreateNewLabDefault();
                    }

                    // On cancel the laboratory stays cleared and nothing is saved.
                    if (!CreateNewLabDescription(labType, ref dataFiles)) return false;
                }

                // The EARS-Net and Elretia routines take this copy by reference, so whatever they
                // do to it leaves the update parameter unchanged.
                bool updateLab = update;
                // Stays false when labType matches no branch, so nothing is saved and the method
                // returns false.
                bool rc = false;
                if (labType == SpecialLabTypes.LabFromData)
                    rc = CreateLaboratoryFromData.CreateNewLabFromData(dataFiles);
                else if (labType == SpecialLabTypes.EARS_Net_CAESAR_Lab)
                    rc = global::CALNEVIO.EARS_Net.Configuration.CreateUpdateLabEarss(this, ref updateLab);
                else if (labType == SpecialLabTypes.ElretiaLab)
                    rc = global::CALNEVIO.Elretia.Configuration.CreateUpdateLabElretia(ref updateLab);
                else if (labType == SpecialLabTypes.GLASS_AMR)
                    rc = global::CALNEVIO.GLASS.Library.LabConfig.CreateUpdateLabGlass(this, update);
                else if (labType == SpecialLabTypes.GLASS_Fungi)
                    rc = global::CALNEVIO.WelveTecExports.WHO_BloodCultureConfiguration.CreateUpdateLabWhoBloodCulture();
                else if (labType == SpecialLabTypes.GLASS_EGASP)
                    rc = global::CALNEVIO.CALTELIO.Library.CreateUpdateLab_CALTELIO(this);
                else if (labType == SpecialLabTypes.CaldaTixLab)
                    rc = global::CALNEVIO.CaldaTix.Library.CreateUpdateLabCaldaTix();
                else if (labType == SpecialLabTypes.QUARIVAN)
                    rc = global::CALNEVIO.QUARIVAN_AnimalHealth.Library.CreateUpdateLabQUARIVAN_AnimalHealth(this, update);
                else if (labType == SpecialLabTypes.TelviRen)
                    rc = global::CALNEVIO.TelviRen.Library.PrilaLia_Configuration.CreateUpdateLabPrilaLia();
                else if (labType == SpecialLabTypes.CYRETIX)
                    rc = global::CALNEVIO.CYRETIX.Library.CreateUpdateLabCYRETIX();
                else if (labType == SpecialLabTypes.WHO_GLASS_ESBL_TriCycle)
                    rc = global::CALNEVIO.TriCycle.Library.CreateUpdateLab_TriCycle(this);
                else if (labType == SpecialLabTypes.EARSVet)
                    rc = global::CALNEVIO.EARS_Vet.Configuration.CreateUpdateEarsVetLab(this);
                else if (labType == SpecialLabTypes.AMRIS)
                    rc = global::CALNEVIO.AMRIS.ConfigLibrary.CreateUpdateLabAMRIS(this);

                // The configuration is saved only after a successful routine, and the review
                // question comes after the save, so the review window opens on a file already
                // written.
                if (rc)
                {
                    modConfigurationRoutines.SaveConfigurationFile();
                    gotoConfigScreen = modConfigurationRoutines.AskReviewConfiguration();
                }
                return rc;
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                modMiscellaneous.SystemErrorHandler(ex, "CreateNewLabSpecial", ModuleName, false, ref userCancel);
                // Any exception reports the error and returns false; the finally block still
                // clears the busy flag.
                return false;
            }
            finally
            {
                _creatingNewLabSpecial = false;
            }
        }

        /// <summary>
        /// Asks the name, codes and country of the new laboratory (and, for a laboratory from data,
        /// the data files); false on cancel.
        /// </summary>
        private bool CreateNewLabDescription(string labType, ref FileNameInfo[] dataFiles)
        {
            // The same creation form serves every special laboratory type; p_CopyOrCreate tells it
            // which type is being made.
            using (var createLaboratory = new CreateOrCopyExistingLaboratory())
            {
                createLaboratory.p_CopyOrCreate = labType;
                FormHelper.ShowModalChild(this, createLaboratory);

                // A cancelled form changes neither the laboratory globals nor dataFiles.
                if (!createLaboratory.p_MakeNewLaboratory) return false;

                // The answers are copied into the global laboratory, which the creation routine
                // and SaveConfigurationFile then work from.
                Globals.Laboratory.CountryCode = createLaboratory.p_NewCountryCode;
                Globals.Laboratory.LaboratoryName = createLaboratory.p_NewLaboratoryName;
                Globals.Laboratory.LaboratoryCode = createLaboratory.p_NewLaboratoryCode;
                Globals.Laboratory.HumanLab = createLaboratory.p_HumanLab;
                Globals.Laboratory.AnimalLab = createLaboratory.p_AnimalLab;
                Globals.Laboratory.FoodLab = createLaboratory.p_FoodLab;
                Globals.Laboratory.EnvironmentalLab = createLaboratory.p_EnvironmentalLab;
                // Holds the chosen data files, which only the laboratory-from-data routine uses.
                dataFiles = createLaboratory.p_DataFiles;
                return true;
            }
        }

        /// <summary>
        /// The laboratory from data is created only as new; there is no update path for it in this
        /// window.
        /// </summary>
        private void LabFromDataMenuItem_Click(object sender, EventArgs e) => CreateSpecialLab(SpecialLabTypes.LabFromData, false);

        /// <summary>
        /// The programme items carry their SpecialLabTypes value in Tag; the update items sit in
        /// _updateProgrammeLabMenuItems.
        /// </summary>
        private void NewProgrammeLabMenuItem_Click(object sender, EventArgs e) => CreateSpecialLab((string)((ToolStripMenuItem)sender).Tag, false);

        /// <summary>
        /// The same Tag as the matching new-laboratory item, but update is true, so the loaded
        /// laboratory is completed instead of replaced.
        /// </summary>
        private void UpdateProgrammeLabMenuItem_Click(object sender, EventArgs e) => CreateSpecialLab((string)((ToolStripMenuItem)sender).Tag, true);
        #endregion

        #region File menu: preferences and exit
        /// <summary>
        /// Both preference items open the same system configuration window, each on its own tab.
        /// </summary>
        private void FileLocationsMenuItem_Click(object sender, EventArgs e) => ShowSystemConfiguration(SystemConfiguration.TabIndexes.FileLocations);

        private void FontsMenuItem_Click(object sender, EventArgs e) => ShowSystemConfiguration(SystemConfiguration.TabIndexes.Fonts);

        private void ShowSystemConfiguration(SystemConfiguration.TabIndexes tab)
        {
            using (var systemConfiguration = new SystemConfiguration())
            {
                // The tab is chosen before the window is shown, so it opens on that tab.
                systemConfiguration.ViewSpecificTab(tab);
                FormHelper.ShowModalChild(this, systemConfiguration);
            }
        }

        private void SelectLanguageMenuItem_Click(object sender, EventArgs e)
        {
            using (var languageAndDates = new LanguageAndDates())
            {
                FormHelper.ShowModalChild(this, languageAndDates);
            }
            // Refreshes the menus and caption after a language or date format change.
            SetMenuVisibility();
        }

        /// <summary>
        /// The chosen code set is kept (also in the user settings, read on start) and the drug
        /// information rebuilt from it; Cancel keeps the current set.
        /// </summary>
        private void SelectAntibioticCodesMenuItem_Click(object sender, EventArgs e)
        {
            string antibioticCodes = string.Empty;
            using (var guidelineSelection = new GuidelineSelection())
            {
                string detail = "ANTIBIOTIC CODES";
                guidelineSelection.LoadForm(ref detail);
                FormHelper.ShowModalChild(this, guidelineSelection);
                guidelineSelection.RetrieveFormOptions(ref antibioticCodes);
            }
            // An empty result means Cancel, so the stored code set and the setting stay unchanged.
            if (!string.IsNullOrEmpty(antibioticCodes))
            {
                Globals.s_antibioticCodes = antibioticCodes;
                Properties.Settings.Default.AntibioticCodes = antibioticCodes;
                Properties.Settings.Default.Save();
            }
            // Runs on both paths, so the laboratory's drug information is rebuilt even after
            // Cancel.
            modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);
        }

        private void ExitMenuItem_Click(object sender, EventArgs e)
        {
            // CloseApplication never returns, and the empty message means no message box is shown
            // on the way out.
            CALNEVIO_Main.CloseApplication(string.Empty);
        }
        #endregion

        #region Data entry menu
        /// <summary>
        /// Asks the name of a new data file (extension = laboratory code, dBASE), creates it with
        /// the fields of the laboratory and opens it in data entry.
        /// </summary>
        private void NewDataFileMenuItem_Click(object sender, EventArgs e)
        {
            // To prevent a double click opening a second window
            if (_gettingNewDataFile) return;
            // Cleared in the finally block, which also restores the menus on cancel and on error.
            _gettingNewDataFile = true;

            try
            {
                string fileName = string.Empty;
                // The suggested name is W followed by the current year and the laboratory's
                // country code. The first filter and the default extension use the laboratory code
                // as the file extension.
                using (var saveDialog = new SaveFileDialog
                {
                    InitialDirectory = Globals.s_applicationDataPathCurrent,
                    FileName = string.Format("W{0}{1}", DateTime.Now.Year, Globals.Laboratory.CountryCode),
                    Filter = string.Format("{0} (*.{1})|*.{1}|DBase (*.DBF)|*.DBF|{2} (*.*)|*.*", Globals.Laboratory.LaboratoryName, Globals.Laboratory.LaboratoryCode, Resources.AllFiles),
                    DefaultExt = Globals.Laboratory.LaboratoryCode
                })
                {
                    // Any result other than OK leaves fileName empty, so nothing below runs.
                    if (saveDialog.ShowDialog() == DialogResult.OK)
                    {
                        fileName = saveDialog.FileName;
                    }
                }

                if (!string.IsNullOrEmpty(fileName))
                {
                    // An existing file of that name is deleted, so the new file is written from
                    // scratch.
                    if (File.Exists(fileName)) File.Delete(fileName);
                    // Recorded in the global that the recent-file update after data entry reads.
                    Globals.s_dataEntryFileInfo = new FileNameInfo(fileName);

                    CreateDataEntryFile(fileName);

                    // Menus are hidden only after the file exists, so a failed create leaves them
                    // as they were.
                    SetMenuVisibility(false);
                    // Shows the empty form, ready for data entry
                    using (var dataEntryForm = new DataEntryForm(false, false, true))
                    {
                        FormHelper.ShowModalChild(this, dataEntryForm);
                    }
                    // The new file heads the recent list only once its data entry window has
                    // closed.
                    IncludeRecentDataFile(Globals.s_dataEntryFileInfo.FilePath, Globals.s_dataEntryFileInfo.FileName);
                }
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                modMiscellaneous.SystemErrorHandler(ex, "NewDataFileMenuItem_Click", ModuleName, false, ref userCancel);
            }
            finally
            {
                // Menus are restored on every path, including cancel and error.
                SetMenuVisibility();
                _gettingNewDataFile = false;
            }
        }

        /// <summary>
        /// Writes an empty dBASE data file with the laboratory's fields (old CreateDatabaseFile), led
        /// by the row index column that data entry keys its isolates by, as in the SQLite data files.
        /// </summary>
        internal static void CreateDataEntryFile(string fileName)
        {
            // The laboratory's field definitions are converted into dBASE field entries; the row
            // index column is then put in front of them.
            var fields = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(Globals.s_labDataFields);
            fields.Insert(0, new System.Collections.Generic.KeyValuePair<string, TorroTec.DataManipulation.dBASE_Field>(DatabaseHelper.RowIndexColumnName, new TorroTec.DataManipulation.dBASE_Field(typeof(int), 0, 20, 5)));
            // Writes with the OEM encoding of the laboratory's country. The writer is created and
            // disposed at once, and no records are added.
            using (new dBASE_Library.Writer(fileName, fields, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
            {
            }
        }

        private void OpenDataFileMenuItem_Click(object sender, EventArgs e)
        {
            if (_gettingDataFile) return;
            _gettingDataFile = true;
            try
            {
                // Starts in the current data folder, or in the program folder when that folder is
                // not a directory.
                string dataPath = CALNEVIO_Main.UsePath(ref Globals.s_applicationDataPathCurrent);
                string dataFile = string.Empty;
                // Opens data entry only when the user picked a file and both its path and name
                // came back non-empty.
                if (GetDataEntryFile(ref dataPath, ref dataFile))
                {
                    OpenDataEntry(dataPath, dataFile);
                }
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                modMiscellaneous.SystemErrorHandler(ex, "OpenDataFileMenuItem_Click", ModuleName, false, ref userCancel);
            }
            finally
            {
                _gettingDataFile = false;
            }
        }

        private void RecentDataFileMenuItem_Click(object sender, EventArgs e)
        {
            // Menu items are numbered from 0, the recent-file lists from 1.
            int index = Array.IndexOf(_recentDataFileMenuItems, sender) + 1;
            string dataPath = Globals.s_previousDataFilePaths[index];
            string dataFile = Globals.s_previousDataFileNames[index];
            // An empty slot does nothing; this item is normally hidden anyway.
            if (string.IsNullOrEmpty(dataFile)) return;

            // A missing file only gets a warning; the list is not changed here, but the next
            // DisplayRecentDataFiles call drops it.
            if (!File.Exists(dataPath + dataFile))
            {
                MessageBox.Show(dataPath + dataFile + Environment.NewLine + Resources.TheFileWasNotFound, string.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            else
            {
                OpenDataEntry(dataPath, dataFile);
            }
        }

        /// <summary>
        /// Sets the data-entry file, checks it against the laboratory configuration and opens data
        /// entry with the menus hidden; the file then heads the recent list.
        /// </summary>
        private void OpenDataEntry(string dataPath, string dataFile)
        {
            // FileNameInfo is built from the name first and the path second.
            Globals.s_dataEntryFileInfo = new FileNameInfo(dataFile, dataPath);

            bool sameSequence = false;
            bool bacTrackFileOutOfDate = false;
            // Both flags are filled by the check and then passed to the data entry form; a failed
            // or cancelled check opens nothing and leaves the menus as they were.
            if (CheckDataFileForDataEntry(ref sameSequence, ref bacTrackFileOutOfDate))
            {
                SetMenuVisibility(false);
                using (var dataEntryForm = new DataEntryForm(bacTrackFileOutOfDate, true, sameSequence))
                {
                    FormHelper.ShowModalChild(this, dataEntryForm);
                }
                // The menus were hidden only inside this block, so they are restored here and not
                // on the failed path.
                IncludeRecentDataFile(Globals.s_dataEntryFileInfo.FilePath, Globals.s_dataEntryFileInfo.FileName);
                SetMenuVisibility();
            }
        }

        /// <summary>
        /// True for a valid data file (dBASE, SQLite or Access) that matches the configuration or
        /// that the user chooses to use anyway.
        /// </summary>
        private bool CheckDataFileForDataEntry(ref bool sameSequence, ref bool bacTrackFileOutOfDate)
        {
            string dataFileFormat = string.Empty;
            if (!modDatabaseTools.CheckValidDataFile(Globals.s_dataEntryFileInfo.FilePath, Globals.s_dataEntryFileInfo.FileName, ref dataFileFormat))
            {
                // In batch mode an invalid file is rejected without a message box.
                if (!Globals.s_batchMode)
                {
                    MessageBox.Show(Resources.FileName + " = " + Globals.s_dataEntryFileInfo.FileName + Environment.NewLine + Environment.NewLine + Resources.ThisIsNotAValidCALNEVIODataFile);
                }
                return false;
            }

            // The format found by the validity check is not used further here; the structure
            // comparison decides the result.
            return CompareDataFileConfigFile(ref sameSequence, ref bacTrackFileOutOfDate);
        }

        /// <summary>
        /// When the data file's fields differ from the configuration, the user reviews the
        /// differences (CompareFileStructure), continues, or cancels.
        /// </summary>
        private bool CompareDataFileConfigFile(ref bool sameSequence, ref bool bacTrackFileOutOfDate)
        {
            string dataPath = Globals.s_dataEntryFileInfo.FilePath;
            string dataFile = Globals.s_dataEntryFileInfo.FileName;
            // One-element arrays filled by reference; FindFileDifferences can replace them with
            // the field lists it finds.
            DataField[] dataFileFields = new DataField[1];
            int[] dataFileMissingLabField = new int[1];
            int[] labMissingDataFileField = new int[1];
            int[,] differentFieldLengths = new int[1, 1];

            bool differencesFound = modDatabaseTools.FindFileDifferences(ref Globals.s_labDataFields, ref dataPath, ref dataFile, ref dataFileFields,
                ref dataFileMissingLabField, ref labMissingDataFileField, ref differentFieldLengths, ref sameSequence);

            // Matching fields open data entry with no question and the out-of-date flag cleared.
            if (!differencesFound)
            {
                bacTrackFileOutOfDate = false;
                return true;
            }

            // Any difference marks the file as out of date, whatever the user chooses next.
            bacTrackFileOutOfDate = true;
            FileStructureDifferenceNotificationForm.FormAction response;
            using (var notification = new FileStructureDifferenceNotificationForm())
            {
                FormHelper.ShowModalChild(this, notification);
                response = notification.RetrieveFormOptions();
            }

            // Reviewing proceeds only if the comparison window says so; any response other than
            // review or continue, such as cancel, ends with false.
            switch (response)
            {
                case FileStructureDifferenceNotificationForm.FormAction.ReviewTheDifferences:
                    bool proceedToDataEntry = false;
                    using (var compareFileStructure = new CompareFileStructure(dataPath, dataFile))
                    {
                        FormHelper.ShowModalChild(this, compareFileStructure);
                        compareFileStructure.RetrieveFormOptions(ref proceedToDataEntry);
                    }
                    return proceedToDataEntry;
                case FileStructureDifferenceNotificationForm.FormAction.ContinueWithDataEntry:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Asks for a data file to edit; the path comes back with a trailing separator. False on
        /// cancel.
        /// </summary>
        private bool GetDataEntryFile(ref string dataPath, ref string dataFile)
        {
            string laboratoryCode = Globals.Laboratory.LaboratoryCode;
            using (var openDialog = new OpenFileDialog())
            {
                openDialog.FileName = string.Empty;
                // With no laboratory code only an all-files filter is offered; otherwise the
                // laboratory code, dBASE, SQLite and all files.
                openDialog.Filter = string.IsNullOrEmpty(laboratoryCode)
                    ? Resources.AllFiles + " (*.*)|*.*"
                    : laboratoryCode + " " + Resources.files + " (*." + laboratoryCode + ")|*." + laboratoryCode + "|DBase (*.DBF)|*.DBF|SQLite (*" + FileExtensions.SQLite + ")|*" + FileExtensions.SQLite + "|" + Resources.AllFiles + " (*.*)|*.*";
                openDialog.DefaultExt = laboratoryCode;
                openDialog.InitialDirectory = dataPath;

                if (openDialog.ShowDialog() == DialogResult.OK)
                {
                    // Splits the chosen file into folder and name; the last argument is the folder
                    // used as a fallback, the same one the dialog started in.
                    modDatabaseTools.ExtractFileNamePath(openDialog.FileName, ref dataPath, ref dataFile, CALNEVIO_Main.UsePath(ref Globals.s_applicationDataPathCurrent));
                    // False when either part comes back empty, even after OK.
                    return !string.IsNullOrEmpty(dataPath) && !string.IsNullOrEmpty(dataFile);
                }
            }

            // Cancel clears both reference arguments, so the caller's starting folder is not kept.
            dataPath = string.Empty;
            dataFile = string.Empty;
            return false;
        }

        /// <summary>
        /// Combine, export or encrypt data files: one window, the encryption is one of its options.
        /// </summary>
        private void ExportDataFilesMenuItem_Click(object sender, EventArgs e)
        {
            // One modal window covers combining, exporting and encrypting; nothing is refreshed
            // when it closes.
            using (var exportData = new ExportCALNEVIO_Data())
            {
                FormHelper.ShowModalChild(this, exportData);
            }
        }

        private void ModifyClinicalReportMenuItem_Click(object sender, EventArgs e)
        {
            using (var modifyClinicalReport = new ModifyClinicalReport())
            {
                FormHelper.ShowModalChild(this, modifyClinicalReport);
            }
        }

        /// <summary>
        /// Lets the user pick a data file and change its field structure against the field table.
        /// </summary>
        private void ModifyDataFileStructureMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                string dataPath = CALNEVIO_Main.UsePath(ref Globals.s_applicationDataPathCurrent);
                string dataFile = string.Empty;
                if (GetDataEntryFile(ref dataPath, ref dataFile))
                {
                    // The window gets the same OEM encoding for the country that
                    // CreateDataEntryFile uses to write new files.
                    using (var modifyFileStructure = new ModifyFileStructure(new FileNameInfo(dataFile, dataPath), Globals.s_dataFieldsTable,
                        Globals.Laboratory.LaboratoryName, Globals.Laboratory.LaboratoryCode, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                    {
                        FormHelper.ShowModalChild(this, modifyFileStructure);
                    }
                }
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                modMiscellaneous.SystemErrorHandler(ex, "ModifyDataFileStructureMenuItem_Click", ModuleName, false, ref userCancel);
            }
        }
        #endregion

        #region Data analysis menu
        private void DataAnalysisMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // The section name is set before the analysis window opens (the error handler
                // reports it); menus are hidden while it runs.
                Globals.s_calnevioSection = "DATA ANALYSIS";
                SetMenuVisibility(false);
                // The analysis window runs modally, so the SetMenuVisibility call below waits
                // until it closes.
                using (var analysisForm = new AnalysisConfigurationMainForm())
                {
                    FormHelper.ShowModalChild(this, analysisForm);
                }
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                modMiscellaneous.SystemErrorHandler(ex, "DataAnalysisMenuItem_Click", ModuleName, false, ref userCancel);
            }
            // Outside the try block but after a catch that swallows every exception, so the menus
            // come back after both normal close and error.
            SetMenuVisibility();
        }

        private void QuickAnalysisMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // Quick analysis does not hide the menus, unlike the full analysis window.
                using (var quickAnalysis = new QuickAnalysisSelection())
                {
                    FormHelper.ShowModalChild(this, quickAnalysis);
                }
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                modMiscellaneous.SystemErrorHandler(ex, "QuickAnalysisMenuItem_Click", ModuleName, false, ref userCancel);
            }
        }
        #endregion

        #region Help menu
        private void DocumentationMenuItem_Click(object sender, EventArgs e)
        {
            // The folder is opened only if it exists; otherwise the user is sent to set it.
            if (Directory.Exists(Globals.s_applicationDocumentPath))
            {
                // Mono opens a folder only through a desktop's file opener (xdg-open); without one it throws
                try
                {
                    // Process.Start with a folder path asks the system shell to open the folder.
                    Process.Start(Globals.s_applicationDocumentPath);
                }
                catch (Exception ex)
                {
                    bool userCancel = false;
                    modMiscellaneous.SystemErrorHandler(ex, "DocumentationMenuItem_Click", ModuleName, false, ref userCancel);
                }
            }
            else
            {
                MessageBox.Show(Resources.PleaseConfigureTheDocumentationPath);
                // After the message, the file locations tab opens so the documentation path can be
                // set at once.
                FileLocationsMenuItem_Click(sender, e);
            }
        }

        private void AboutMenuItem_Click(object sender, EventArgs e)
        {
            // The title shown comes from the library's untranslated resources, not from the entry
            // assembly title that the caption uses.
            using (var softwareInformation = new SoftwareInformation(TorroTec.Properties.Resources.NonTranslatedResources.CALNEVIO_SoftwareTitle))
            {
                FormHelper.ShowModalChild(this, softwareInformation);
            }
        }
        #endregion
    }
}
