/*
 * Runs the main window where a user picks a saved .cfg configuration, an input data file and an
 * output file, and then converts the data on a background worker. Choosing an entry in the list
 * calls OnChange, which loads that configuration and fills the input, table and output fields. The
 * format buttons open the configuration screen and then call UpdateConfigList to rescan the
 * folder. BeginConversionButton_Click starts the worker, whose DoWork handler is
 * ImportRoutines.BeginImport. ImportRoutines events then open the progress and sample dialogs
 * through BeginInvoke, and WorkerCompleted closes the progress dialog and reports the result.
 * Globals.BaclinkConfig is shared by nearly every handler, and each one sets its
 * ConfigurationFileName before calling ReadBaclinkConfigurationFile.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.Properties;


namespace BacLink
{
internal partial class BacLinkMainForm : TorroTec.FormTemplate
{
	
	/// <summary>
	/// Also used as the form's Name in InitializeComponent, so the form name and the error reports
	/// carry the same text.
	/// </summary>
	private const string ModuleName = "MainBacLinkForm"; //Used in error handlers
	
	/// <summary>
	/// Restarted when a conversion starts and stopped in WorkerCompleted, which reads Elapsed for
	/// the completion message.
	/// </summary>
	private readonly System.Diagnostics.Stopwatch _conversionTimer = new System.Diagnostics.Stopwatch();
	
	/// <summary>
	/// Holds conversion messages that arrive before the progress dialog exists.
	/// ShowConversionProgressForm passes them to the dialog once it opens.
	/// </summary>
	private readonly System.Text.StringBuilder _previsibleMessages = new System.Text.StringBuilder();
	
	/// <summary>
	/// Lock for appends to _previsibleMessages, because ImportRoutines can raise messages from the
	/// worker thread.
	/// </summary>
	private readonly object _syncObject = new object();
	
	private string[] _configfiles = null;
	public BacLinkMainForm() : base()
	{
		
		//This call is required by the Windows Form Designer.
		InitializeComponent();
		
		// These handlers are attached to static ImportRoutines events. Each handler posts its work
		// back to this form's UI thread itself.
		ImportRoutines.ShowConversionProgressFormEvent += new ImportRoutines.ShowConversionProgressFormEventEventHandler(ShowConversionProgressForm);
		ImportRoutines.ConversionInitialIsolateDisplay += new ImportRoutines.ConversionInitialIsolateDisplayEventHandler(ShowSampleIsolateForm);
		
	}

		/// <summary>
		/// Every assignment unhooks DoWork and RunWorkerCompleted from the old worker and hooks
		/// them onto the new one. Replacing the worker therefore never leaves two workers calling
		/// WorkerCompleted. Synchronized makes each accessor lock on the form instance.
		/// </summary>
		private System.ComponentModel.BackgroundWorker ConversionWorker
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _conversionWorker;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_conversionWorker != null)
				{
					_conversionWorker.DoWork -= ImportRoutines.BeginImport;
					_conversionWorker.RunWorkerCompleted -= WorkerCompleted;
				}
				
				_conversionWorker = value;
				if (_conversionWorker != null)
				{
					_conversionWorker.DoWork += ImportRoutines.BeginImport;
					_conversionWorker.RunWorkerCompleted += WorkerCompleted;
				}
			}
		}
		private System.ComponentModel.BackgroundWorker _conversionWorker;
		
		/// <summary>
		/// Set on the UI thread in ShowConversionProgressForm and read in WorkerCompleted.
		/// Synchronized accessors serialise those reads and writes.
		/// </summary>
		private ConversionProgress ConversionProgressInstance
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _conversionProgressInstance;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_conversionProgressInstance = value;
			}
		}
		private ConversionProgress _conversionProgressInstance;
		
		#region "Subroutines"
		
		#region "Form handling routines"
		
		/// <summary>
		/// SetupDefaults runs first, and the designer's placeholder texts are then blanked. In
		/// batch mode the list is never filled, so nothing is selected and the three buttons below
		/// end up disabled.
		/// </summary>
		private void MainBacLinkForm_Load(object eventSender, System.EventArgs eventArgs)
		{
			
			try
			{
				MainModule.SetupDefaults();
				ConfigFilePathLabel.Text = string.Empty;
				ConfigFileNameLabel.Text = string.Empty;
				InputFileNameTextBox.Text = string.Empty;
				InputFileNameTextBox.Text = string.Empty;
				OutputFileNameTextBox.Text = string.Empty;
				OutputFileNameTextBox.Text = string.Empty;
				cmbTableName.Text = string.Empty;
				
				if (!Globals.BatchMode)
				{
					//Show the saved configurations
					UpdateConfigList();
					//Select the first configuration in the list
					if (ConfigurationsListView.Items.Count > 0)
					{
						this.ActiveControl = ConfigurationsListView;
						// Selecting the first item raises SelectedIndexChanged, so OnChange loads
						// that configuration before the buttons are enabled below.
						ConfigurationsListView.Items[0].Selected = true;
					}
				}
				
				// These three buttons act on the selected configuration, so they are enabled only
				// when an item is selected.
				EditFormatButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
				DeleteFormatButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
				BeginConversionButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;

			}
			catch (Exception ex)
			{
				bool BlankVariable = false;
				MainModule.SystemErrorHandler(ex, "MainBacLinkForm_Load", ModuleName, false, ref BlankVariable);
			}

		}
		
		/// <summary>
		/// Keeps the single header-less column almost as wide as the list. For example, a 455-pixel
		/// client area gives a 445-pixel column, which leaves room so no horizontal scroll bar
		/// appears.
		/// </summary>
		private void LabColumnResize(object s, System.EventArgs e)
		{
			ConfigurationsListView.Columns[0].Width = ConfigurationsListView.ClientSize.Width - 10;
		}
		
		/// <summary>
		/// Shared by the Exit button and the File &gt; Exit menu item. MainModule.CloseApplication
		/// runs before the form closes.
		/// </summary>
		private void ExitApplication_Click(object sender, System.EventArgs e)
		{
			MainModule.CloseApplication(string.Empty);
			this.Close();
		}
		
		/// <summary>
		/// Translations are re-applied only when the language dialog returns OK. Cancelling leaves
		/// every caption as it was.
		/// </summary>
		private void SelectLanguageToolStripMenuItem_Click(object sender, System.EventArgs e)
		{

			using (LanguageSelectionForm lf = new LanguageSelectionForm())
			{
				if (TorroTec.FormHelper.ShowModalChild(this, lf, false, FormStartPosition.CenterParent) == DialogResult.OK)
				{
					this.ApplyTranslations();
				}
			}
		}
		
		private void DocumentationToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			// ApplicationPath is joined directly to the folder name, so it must already end with a
			// path separator.
			string path = Globals.ApplicationPath + "Documents\\";
			if (System.IO.Directory.Exists(path))
			{
				// Mono opens a folder only through a desktop's file opener (xdg-open); without one it throws
				try
				{
					// Passing a directory to Process.Start asks the shell to open the folder.
					// Failures go to the standard error handler rather than reaching the user as a
					// crash.
					System.Diagnostics.Process.Start(path);
				}
				catch (Exception ex)
				{
					bool BlankVariable = false;
					MainModule.SystemErrorHandler(ex, "DocumentationToolStripMenuItem_Click", ModuleName, false, ref BlankVariable);
				}
			}
		}
		
		private void AboutToolStripMenuItem_Click(object sender, System.EventArgs e)
		{

			using (SoftwareInformation sf = new SoftwareInformation(TorroTec.Properties.Resources.NonTranslatedResources.BacLink_SoftwareTitle))
			{
				TorroTec.FormHelper.ShowModalChild(this, sf, false, FormStartPosition.CenterParent);
			}
		}

		private void CheckForUpdatesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The update form receives MainModule.CloseApplication as a callback, together with
			// the temporary files path.
			using (CheckForUpdates cfu = new CheckForUpdates(Globals.TemporaryFilesPath, MainModule.CloseApplication))
			{
				TorroTec.FormHelper.ShowModalChild(this, cfu, false, FormStartPosition.CenterParent);
			}

		}
		
		/// <summary>
		/// Overrides the FormTemplate hook that the language dialog triggers. Both Browse buttons
		/// and both file-name labels share one resource string. The window title comes from the
		/// non-translated resources, so it stays the same in every language.
		/// </summary>
		protected override void ApplyTranslations()
		{
			NewDataFileGroupBox.Text = TorroTec.TorroTec_Resources.Resources.NewDataFile;
			SelectLanguageToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.SelectLanguage1;
			BeginConversionButton.Text = TorroTec.TorroTec_Resources.Resources.BeginConversion1;
			ExitButton.Text = TorroTec.TorroTec_Resources.Resources.Exit1;
			BrowseForOutputFileButton.Text = TorroTec.TorroTec_Resources.Resources.Browse;
			BrowseForInputFileButton.Text = TorroTec.TorroTec_Resources.Resources.Browse;
			InputTableNameLabel.Text = TorroTec.TorroTec_Resources.Resources.TableName;
			FileFormatLabel.Text = TorroTec.TorroTec_Resources.Resources.FileFormat;
			OutputFileNameLabel.Text = TorroTec.TorroTec_Resources.Resources.FileName;
			SelectDatesButton.Text = TorroTec.TorroTec_Resources.Resources.Dates1;
			DeleteFormatButton.Text = TorroTec.TorroTec_Resources.Resources.DeleteFormat1;
			EditFormatButton.Text = TorroTec.TorroTec_Resources.Resources.EditFormat1;
			NewFormatButton.Text = TorroTec.TorroTec_Resources.Resources.NewFormat1;
			InputFileNameLabel.Text = TorroTec.TorroTec_Resources.Resources.FileName;
			ChooseTheNameAndFormatLabel.Text = TorroTec.TorroTec_Resources.Resources.ChooseTheNameAndFormatOfTheOriginalDataFile;
			EnterANameAndFormatLabel.Text = TorroTec.TorroTec_Resources.Resources.EnterANameAndFormatForTheNewDataFileClickOnBeginConversion;
			IfTheFormatOfYourDataLabel.Text = TorroTec.TorroTec_Resources.Resources.IfTheFormatOfYourDataFileDoesNotAppearOnTheListChooseNewFormat;
			BrowseForOtherconfigurationsToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.BrowseForOtherConfigurations2;
			HelpToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.Help1;
			DocumentationToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.Documentation;
			FileToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.File1;
			ExitToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.Exit1;
			CheckForUpdatesToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.CheckForUpdates;
			this.Text = TorroTec.Properties.Resources.NonTranslatedResources.BacLink_SoftwareTitle;
		}
		
		#endregion
		
		#region "DefinedFormats button code"
		
		/// <summary>
		/// Clears the current configuration name and remembers the selected index before opening
		/// the configuration screen. After the screen closes, the list is rescanned.
		/// </summary>
		private void NewFormatButton_Click(object sender, System.EventArgs e)
		{
			int savedSelectedIndex;
			
			try
			{
				Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
				savedSelectedIndex = 0;
				if (ConfigurationsListView.SelectedItems.Count > 0)
				{
					savedSelectedIndex = ConfigurationsListView.SelectedItems[0].Index;
				}

				using (ConfigurationMainScreen cf = new ConfigurationMainScreen())
				{
					TorroTec.FormHelper.ShowModalChild(this, cf, false, FormStartPosition.CenterParent);
				}

				UpdateConfigList();

				// When no configuration name is set after the rescan and the list has entries, the
				// index selected before the screen opened is selected again.
				if (string.IsNullOrEmpty(Globals.BaclinkConfig.ConfigurationFileName) && ConfigurationsListView.Items.Count > 0)
				{
					this.ActiveControl = ConfigurationsListView;
					ConfigurationsListView.SelectedItems.Clear();
					ConfigurationsListView.SelectedIndices.Add(savedSelectedIndex);
				}
			}
			catch (Exception ex)
			{
				bool BlankVariable = false;
				MainModule.SystemErrorHandler(ex, "NewFormatButton_Click", "BacLinkMainForm", false, ref BlankVariable);
			}
		}
		
		/// <summary>
		/// Deletes the selected configuration file from disk after a Yes/No confirmation that shows
		/// its full path. The selection then stays at the same position in the refreshed list.
		/// </summary>
		private void DeleteFormatButton_Click(object sender, System.EventArgs e)
		{
			int savedSelectedIndex;
			ListView ConfigItems;
			
			try
			{
				if (!string.IsNullOrEmpty(Globals.BaclinkConfig.ConfigurationFileName) && MessageBox.Show(Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName + "\r\n\r\n" + TorroTec.TorroTec_Resources.Resources.DoYouWantToDeleteThisConfigurationFile, TorroTec.TorroTec_Resources.Resources.Confirm, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					// The index is taken before the file is deleted, because UpdateConfigList
					// rebuilds every item.
					savedSelectedIndex = ConfigurationsListView.Items.IndexOf(ConfigurationsListView.SelectedItems[0]);
					
					System.IO.File.Delete(Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName);
					Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
					// The global name and import format are cleared so the deleted file's settings
					// are not treated as the current configuration.
					Globals.BaclinkConfig.ImportFile.FileFormat = string.Empty;
					
					UpdateConfigList();
					
					ConfigItems = ConfigurationsListView;
					if (ConfigItems.Items.Count > 0)
					{
						// If the list shrank past the saved index, the last item is selected
						// instead. Example: deleting index 4 from a five-item list leaves four
						// items, and since 4 > 3 index 3 is selected.
						if (savedSelectedIndex <= ConfigItems.Items.Count - 1)
						{
							ConfigItems.Items[savedSelectedIndex].Selected = true;
						}
						else
						{
							ConfigItems.Items[ConfigItems.Items.Count - 1].Selected = true;
						}
					}
				}
			}
			catch (Exception ex)
			{
				bool BlankVariable = false;
				MainModule.SystemErrorHandler(ex, "DeleteConfiguration", ModuleName, false, ref BlankVariable);
			}
		}
		
		/// <summary>
		/// Opens the configuration screen for the selected file while keeping what the user has
		/// typed on the main form. The current import location, name and table and the export path
		/// are captured before editing. The typed values are put back only if the edit left those
		/// settings unchanged.
		/// </summary>
		private void EditFormatButton_Click(object sender, System.EventArgs e)
		{
			int i;
			string ImportFileDirectory = string.Empty;
			string ImportFileName = string.Empty;
			string ExportFileDirectory = string.Empty;
			string savedInputFileName = string.Empty;
			string savedTableName = string.Empty;
			string savedOutputFileName = string.Empty;
			string FileName = string.Empty;
			string FilePath = string.Empty;
			
			try
			{
				bool loadAll = false;
				bool silent = false;
				// The first read uses loadAll false and serves only as a gate. If it fails,
				// nothing in the main form is touched.
				if (ImportRoutines.ReadBaclinkConfigurationFile(ref loadAll, ref silent, ""))
				{
					savedInputFileName = InputFileNameTextBox.Text;
					savedTableName = cmbTableName.Text;
					savedOutputFileName = OutputFileNameTextBox.Text;

					ImportFileDirectory = Globals.BaclinkConfig.ImportFile.DataFileLocation + Globals.BaclinkConfig.ImportFile.DataFileName;
					ImportFileName = Globals.BaclinkConfig.ImportFile.DataTableName;
					ExportFileDirectory = Globals.BaclinkConfig.ExportFile.DataFileLocation + Globals.BaclinkConfig.ExportFile.DataFileName;

					var ItemTagSelectedIndex = ConfigurationsListView.SelectedIndices[0];
					var CurrentlySelectedItem = ConfigurationsListView.SelectedItems[0];
					// The list item's Tag holds the bare .cfg file name set in UpdateConfigList.
					// The full reload below loads that file for the configuration screen.
					Globals.BaclinkConfig.ConfigurationFileName = (string)CurrentlySelectedItem.Tag;
					bool reloadAll = true;
					bool reloadSilent = false;
					if (!ImportRoutines.ReadBaclinkConfigurationFile(ref reloadAll, ref reloadSilent, ""))
					{
						return;
					}

					using (ConfigurationMainScreen cmc = new ConfigurationMainScreen())
					{
						TorroTec.FormHelper.ShowModalChild(this, cmc, false, FormStartPosition.CenterParent);
					}

					UpdateConfigList();

					this.ActiveControl = ConfigurationsListView;
					// The saved index is re-selected, focused and scrolled to the top after
					// UpdateConfigList has rebuilt the items.
					ConfigurationsListView.Items[ItemTagSelectedIndex].Selected = true;
					ConfigurationsListView.Items[ItemTagSelectedIndex].Focused = true;
					ConfigurationsListView.TopItem = ConfigurationsListView.Items[ItemTagSelectedIndex];

					// The tab separates location-plus-name from the table name. A change that only
					// moves text between those parts, such as folder "C:\a" and file "b" becoming
					// folder "C:\" and file "ab", still counts as a difference in the table part.
					if (ImportFileDirectory + "\t" + ImportFileName == Globals.BaclinkConfig.ImportFile.DataFileLocation + Globals.BaclinkConfig.ImportFile.DataFileName + "\t" + Globals.BaclinkConfig.ImportFile.DataTableName)
					{
						InputFileNameTextBox.Text = savedInputFileName;
						string inputPath = InputFileNameTextBox.Text;
						string defaultPath = Globals.ApplicationDataPath;
						defaultPath = MainModule.UsePath(ref defaultPath);
						// ExtractFileNamePath splits the restored text into the FileName and
						// FilePath locals that EnableTableName uses to list the file's tables.
						modDatabaseRoutines.ExtractFileNamePath(ref inputPath, ref FileName, ref FilePath, ref defaultPath);
						InputFileNameTextBox.Text = inputPath;

						bool configMode = false;
						ComboBox tableNameComboBox = cmbTableName;
						Label tableNameLabel = InputTableNameLabel;
						bool updateTables = true;
						MainModule.EnableTableName(ref configMode, ref tableNameComboBox, ref tableNameLabel, ref FileName, ref FilePath, ref updateTables);
						// EnableTableName takes its controls by ref, so whatever it hands back is
						// stored in the form fields again.
						cmbTableName = tableNameComboBox;
						InputTableNameLabel = tableNameLabel;
						// The Dates button is shown only when a table box is visible and the
						// import format is not one of the Excel formats.
						SelectDatesButton.Visible = cmbTableName.Visible && !BacLinkInputFileFormats.ExcelFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat);
						{
							ref ComboBox withBlock = ref cmbTableName;
							if (!string.IsNullOrEmpty(savedTableName))
							{
								var loopTo = withBlock.Items.Count - 1;
								for (i = 0; i <= loopTo; i++)
								{
									// Re-selects the table the user had chosen, if the refreshed
									// list still contains an entry with exactly that text.
									// Otherwise the selection EnableTableName made stays.
									if (((string)cmbTableName.Items[i] ?? "") == (savedTableName ?? ""))
									{
										withBlock.SelectedIndex = i;
										break;
									}
								}
							}
						}
					}

					// The typed output path survives only if the export location and name were not
					// changed in the configuration screen.
					if (ExportFileDirectory == Globals.BaclinkConfig.ExportFile.DataFileLocation + Globals.BaclinkConfig.ExportFile.DataFileName)
					{
						OutputFileNameTextBox.Text = savedOutputFileName;
					}
				}
			}
			catch (Exception ex)
			{
				bool BlankVariable = false;
				MainModule.SystemErrorHandler(ex, "EditFormatButton_Click", "BacLinkMainForm", false, ref BlankVariable);
			}
		}
		
		/// <summary>
		/// Points the list at another folder. The configuration name is cleared so no file from the
		/// old folder is looked for when the list is rebuilt.
		/// </summary>
		private void BrowseForOtherconfigurationsToolStripMenuItem_Click_1(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;

			try
			{
				using (SelectFolderDialog sfd = new SelectFolderDialog(Globals.BaclinkConfig.ConfigurationFilePath, TorroTec.TorroTec_Resources.Resources.SelectTheConfigurationDirectory, true))
				{
					if (TorroTec.FormHelper.ShowModalChild(this, sfd, false, FormStartPosition.CenterParent) == DialogResult.OK)
					{
						Globals.BaclinkConfig.ConfigurationFilePath = sfd.SelectedPath;
						Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
						ConfigFilePathLabel.Text = Globals.BaclinkConfig.ConfigurationFilePath;
						ConfigFileNameLabel.Text = Globals.BaclinkConfig.ConfigurationFileName;
						UpdateConfigList();
					}
				}
			}
			finally
			{
				// Restored in finally so the wait cursor goes away even if the dialog or the
				// rescan throws.
				this.Cursor = Cursors.Arrow;
			}
		}

		/// <summary>
		/// Rebuilds the list from every *.cfg file in the configuration folder. Each file is read
		/// silently to get its display text, and the items are sorted by that text.
		/// </summary>
		private void UpdateConfigList()
		{
			int Item = 0;
			string SavedConfigurationFileName;
			System.IO.DirectoryInfo MyDirInfo;
			System.IO.FileInfo[] FileInfo;
			System.Collections.Generic.SortedList<string, ListViewItem> newItemsList;
			
			try
			{
				// The current name is saved because the loop below sets the global to each file in
				// turn. The saved name decides which rebuilt item starts selected.
				SavedConfigurationFileName = Globals.BaclinkConfig.ConfigurationFileName;
				Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
				
				// A blank folder falls back first to the saved ConfigurationPath setting, if that
				// directory exists, and otherwise to the application folder.
				if (string.IsNullOrWhiteSpace(Globals.BaclinkConfig.ConfigurationFilePath))
				{
					if (!string.IsNullOrEmpty(BacLink.Properties.Settings.Default.ConfigurationPath) && System.IO.Directory.Exists(BacLink.Properties.Settings.Default.ConfigurationPath))
					{
						Globals.BaclinkConfig.ConfigurationFilePath = BacLink.Properties.Settings.Default.ConfigurationPath;
					}
					else
					{
						Globals.BaclinkConfig.ConfigurationFilePath = Globals.ApplicationPath;
					}
				}

				MyDirInfo = new System.IO.DirectoryInfo(Globals.BaclinkConfig.ConfigurationFilePath);
				FileInfo = MyDirInfo.GetFiles("*.cfg");

				ConfigurationsListView.Items.Clear();
				newItemsList = new System.Collections.Generic.SortedList<string, ListViewItem>();
				foreach (System.IO.FileInfo fi in FileInfo)
				{
					var newItem = new ListViewItem();
					// ReadBaclinkConfigurationFile works from the global configuration name, so
					// the name is set before each read.
					Globals.BaclinkConfig.ConfigurationFileName = fi.Name;
					
					bool loadAll = true;
					bool silent = true;
					if (ImportRoutines.ReadBaclinkConfigurationFile(ref loadAll, ref silent, ""))
					{
						// Only files that read successfully and report version "A" or "B" get
						// display text: the laboratory name, or the file name when the laboratory
						// name is blank. Any other file keeps an empty Text but still appears in
						// the list.
						if (Globals.BaclinkConfig.Version == "A" || Globals.BaclinkConfig.Version == "B")
						{
							if (!string.IsNullOrWhiteSpace(Globals.BaclinkConfig.LaboratoryName))
							{
								newItem.Text = Globals.BaclinkConfig.LaboratoryName;
							}
							else
							{
								newItem.Text = Globals.BaclinkConfig.ConfigurationFileName;
							}
						}
					}
					
					// The Tag always holds the file name, whatever text is shown. OnChange and
					// EditFormatButton_Click use it to load the file.
					newItem.Tag = fi.Name;
					
					if ((SavedConfigurationFileName ?? "") == (fi.Name ?? ""))
					{
						Globals.BaclinkConfig.ConfigurationFileName = fi.Name;
						newItem.Selected = true;
					}

					var dupeCount = 0;
					var itemText = newItem.Text;
					// SortedList needs unique keys, so repeated display texts get a numbered
					// suffix. Example: two "Lab A" files become the keys "Lab A" and "Lab A!1",
					// while both items still show "Lab A".
					while (newItemsList.ContainsKey(itemText))
					{
						dupeCount += 1;
						itemText = newItem.Text + "!" + dupeCount;
					}
					newItemsList.Add(itemText, newItem);
				}

				// Items are added in key order, so the list appears sorted by display text rather
				// than by file name.
				foreach (string itemName in newItemsList.Keys)
				{
					var itemToAdd = newItemsList[itemName];
					ConfigurationsListView.Items.Add(itemToAdd);
				}

				// When no item matched the saved name, the first one is selected, which raises
				// SelectedIndexChanged and loads it through OnChange.
				if (ConfigurationsListView.Items.Count > 0 && ConfigurationsListView.SelectedItems.Count == 0)
				{
					ConfigurationsListView.SelectedIndices.Add(0);
				}

				Array.Resize(ref _configfiles, Item + 1);
				// An empty list raises no selection change, so OnChange is called directly. With
				// zero items it only disables the three buttons.
				if (ConfigurationsListView.Items.Count == 0)
				{
					OnChange();
				}
			}
			catch (Exception ex)
			{
				bool BlankVariable = false;
				MainModule.SystemErrorHandler(ex, "UpdateConfigList", ModuleName, false, ref BlankVariable);
			}
		}
		
		#endregion
		
		/// <summary>
		/// Loads the selected configuration and fills the form from it. This covers the folder and
		/// file labels, the input path, the table list, the Dates button and a default output path.
		/// </summary>
		private void OnChange()
		{
			string Path;
			
			EditFormatButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
			DeleteFormatButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
			BeginConversionButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
			
			string fileNameOnly = string.Empty;
			string pathNameOnly = string.Empty;
			
			// Any non-empty list reaches this point with a selection, because
			// ConfigurationsListViewExt_SelectedIndexChanged handles the no-selection case before
			// calling here.
			if (ConfigurationsListView.Items.Count != 0)
			{
				var selectedItem = ConfigurationsListView.SelectedItems[0];
				Globals.BaclinkConfig.ConfigurationFileName = (string)selectedItem.Tag;
				
				bool loadAll = true;
				bool silent = false;
				// If the file cannot be read, the fields keep their previous contents. Only the
				// button states above have been updated.
				if (!ImportRoutines.ReadBaclinkConfigurationFile(ref loadAll, ref silent, ""))
				{
					return;
				}

				ref Type_BacLinkConfiguration withBlock = ref Globals.BaclinkConfig;
				ConfigFilePathLabel.Text = withBlock.ConfigurationFilePath;
				ConfigFileNameLabel.Text = withBlock.ConfigurationFileName;
				InputFileNameTextBox.Text = withBlock.ImportFile.DataFileLocation + withBlock.ImportFile.DataFileName;
				Path = InputFileNameTextBox.Text;
				
				string defaultPath = Globals.ApplicationDataPath;
				defaultPath = MainModule.UsePath(ref defaultPath);
				modDatabaseRoutines.ExtractFileNamePath(ref Path, ref fileNameOnly, ref pathNameOnly, ref defaultPath);
				InputFileNameTextBox.Text = Path;
				
				bool configMode = false;
				ComboBox tableNameComboBox = cmbTableName;
				Label tableNameLabel = InputTableNameLabel;
				bool updateTables = true;
				MainModule.EnableTableName(ref configMode, ref tableNameComboBox, ref tableNameLabel, ref fileNameOnly, ref pathNameOnly, ref updateTables);
				cmbTableName = tableNameComboBox;
				InputTableNameLabel = tableNameLabel;
				string fileFormat = withBlock.ImportFile.FileFormat ?? "";
				// Access configurations re-select the table saved in the file. NARMS
				// configurations select the last option EnableTableName offered. Other formats
				// keep whatever selection EnableTableName made.
				if (fileFormat == (BacLinkInputFileFormats.Access ?? ""))
				{
					//Select the table saved in the configuration file
					cmbTableName.Text = Globals.BaclinkConfig.ImportFile.DataTableName;
				}
				else if (fileFormat == (BacLinkInputFileFormats.NARMS ?? ""))
				{
					//Select the last of the suggested pulldown options.
					cmbTableName.SelectedIndex = cmbTableName.Items.Count - 1;
				}
				
				SelectDatesButton.Visible = cmbTableName.Visible && !BacLinkInputFileFormats.ExcelFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat);

				// The output folder falls back from the export location to the import location,
				// and then to the application data path. An empty export name becomes "*.sqlite".
				// Example: with no export settings and an import location of C:\Data\ the box
				// shows C:\Data\*.sqlite.
				string ExportFileDataLocation = withBlock.ExportFile.DataFileLocation;
				if (string.IsNullOrEmpty(ExportFileDataLocation))
				{
					ExportFileDataLocation = withBlock.ImportFile.DataFileLocation;
					if (string.IsNullOrEmpty(ExportFileDataLocation))
					{
						string dataPath = Globals.ApplicationDataPath;
						ExportFileDataLocation = MainModule.UsePath(ref dataPath);
					}
				}

				string ExportFileDataFileName = withBlock.ExportFile.DataFileName;
				if (string.IsNullOrEmpty(ExportFileDataFileName))
				{
					ExportFileDataFileName = "*.sqlite";
				}
				OutputFileNameTextBox.Text = ExportFileDataLocation + ExportFileDataFileName;
			}
		}
		
		#endregion
		
		#region "Conversion Code"
		
		/// <summary>
		/// Ignored while a conversion is already running. The form is disabled until
		/// WorkerCompleted enables it again.
		/// </summary>
		private void BeginConversionButton_Click(object sender, System.EventArgs e)
		{

			if (ConversionWorker == null || ConversionWorker.IsBusy == false)
			{
				this.Enabled = false;
				Globals.UserHasDefinedCode = false;
				_previsibleMessages.Clear();
				// Messages raised before the progress dialog exists are collected in
				// _previsibleMessages so they can be shown later.
				ImportRoutines.ConversionMessage += new ImportRoutines.ConversionMessageEventHandler(HandlePrevisibleMessages);

				// Assigning through the property wires DoWork to ImportRoutines.BeginImport and
				// RunWorkerCompleted to WorkerCompleted.
				ConversionWorker = new System.ComponentModel.BackgroundWorker() { WorkerSupportsCancellation = true };

				// The inputs are read here on the UI thread and passed in AnalysisLaunchOptions,
				// so the worker does not touch the controls. An unselected table gives an empty
				// table name.
				var inputFilePath = InputFileNameTextBox.Text.Trim();
				var inputTableName = string.Empty;
				if (cmbTableName.SelectedItem != null)
				{
					inputTableName = cmbTableName.SelectedItem.ToString().Trim();
				}
				var outputFilePath = OutputFileNameTextBox.Text.Trim();

				_conversionTimer.Restart();
				ConversionWorker.RunWorkerAsync(new AnalysisLaunchOptions(inputFilePath, inputTableName, outputFilePath, this));
			}
		}
		
		private void Cancel_Button_Click(object sender, System.EventArgs e)
		{
			Globals.UserCancelConversion = true;
		}
		
		/// <summary>
		/// Raised by ImportRoutines, which may be running on the worker thread. BeginInvoke on the
		/// button moves the work to the UI thread without blocking the caller.
		/// </summary>
		private void ShowConversionProgressForm()
		{
			BeginConversionButton.BeginInvoke(new Action(() =>
			{
				ConversionProgressInstance = new ConversionProgress();

				// The dialog's handler is attached before the buffering handler is detached. A
				// message raised in between therefore reaches at least one of them.
				ImportRoutines.ConversionMessage += ConversionProgressInstance.ConversionMessageHandler;
				ImportRoutines.ConversionMessage -= HandlePrevisibleMessages;

				// Messages buffered so far are handed over, so the dialog shows everything since
				// the conversion began.
				ConversionProgressInstance.AcceptPrevisibleMessage(_previsibleMessages.ToString());

				ImportRoutines.NewCode += new ImportRoutines.NewCodeEventHandler(ConversionProgressInstance.HandleNewCodeEvent);
				ImportRoutines.ConversionProgressUpdate += new ImportRoutines.ConversionProgressUpdateEventHandler(ConversionProgressInstance.HandleProgressUpdate);
				CodeLogging.ConversionProgressUpdate += new CodeLogging.ConversionProgressUpdateEventHandler(ConversionProgressInstance.HandleProgressUpdate);
				ImportRoutines.ConversionRowCountUpdate += new ImportRoutines.ConversionRowCountUpdateEventHandler(ConversionProgressInstance.HandleRowCountUpdate);
				ImportRoutines.ConversionShowWaitCursor += new ImportRoutines.ConversionShowWaitCursorEventHandler(ConversionProgressInstance.HandleShowWaitCursor);

				// Shown as a modal child, so this call does not return until the dialog closes.
				// WorkerCompleted closes it from its own thread through Invoke.
				TorroTec.FormHelper.ShowModalChild(this, ConversionProgressInstance, false, FormStartPosition.CenterScreen);

			}));
		}

		/// <summary>
		/// Shows the first imported isolates for confirmation, on the UI thread through
		/// BeginInvoke. Choosing Cancel there sets UserCancelConversion.
		/// </summary>
		private void ShowSampleIsolateForm(long importedIsolateCount, DataTable conversionSampleDataTable, DataTable conversionSampleAntibioticDataTable)
		{
			BeginConversionButton.BeginInvoke(new Action(() =>
			{

				this.BringToFront();

				using (SampleIsolateDisplay si = new SampleIsolateDisplay(importedIsolateCount, conversionSampleDataTable, conversionSampleAntibioticDataTable))
				{
					var dialogResult = TorroTec.FormHelper.ShowModalChild(this, si, false, FormStartPosition.CenterScreen);
					if (dialogResult == DialogResult.Cancel)
					{
						Globals.UserCancelConversion = true;
					}

				}

				// Set after the sample dialog closes, whether or not the user cancelled.
				Globals.ConversionProgressLoadCompleted = true;

			}));
		}
		
		#region "Conversion Display Control Routines"
		
		/// <summary>
		/// Runs when the worker finishes, whether it succeeded, failed or was cancelled. It stops
		/// the timer, takes down the progress dialog, reports the outcome and enables the form
		/// again.
		/// </summary>
		private void WorkerCompleted(object s, System.ComponentModel.RunWorkerCompletedEventArgs e)
		{
			_conversionTimer.Stop();

			if (ConversionProgressInstance != null && ConversionProgressInstance.Visible)
			{
				// Invoke runs synchronously on the dialog's thread, so the log is generated and
				// every handler is detached before the dialog is closed and disposed.
				ConversionProgressInstance.Invoke(new Action(() =>
				{

					ConversionProgressInstance.GenerateMessageLog();
					ConversionProgressInstance.ConversionCompleted = true;

					ImportRoutines.ConversionMessage -= ConversionProgressInstance.ConversionMessageHandler;
					ImportRoutines.NewCode -= new ImportRoutines.NewCodeEventHandler(ConversionProgressInstance.HandleNewCodeEvent);
					ImportRoutines.ConversionProgressUpdate -= new ImportRoutines.ConversionProgressUpdateEventHandler(ConversionProgressInstance.HandleProgressUpdate);
					CodeLogging.ConversionProgressUpdate -= new CodeLogging.ConversionProgressUpdateEventHandler(ConversionProgressInstance.HandleProgressUpdate);
					ImportRoutines.ConversionRowCountUpdate -= new ImportRoutines.ConversionRowCountUpdateEventHandler(ConversionProgressInstance.HandleRowCountUpdate);
					ImportRoutines.ConversionShowWaitCursor -= new ImportRoutines.ConversionShowWaitCursorEventHandler(ConversionProgressInstance.HandleShowWaitCursor);

					ConversionProgressInstance.Close();
					ConversionProgressInstance.Dispose();

				}));
			}

			if (e.Error != null)
			{
				bool BlankVariable = false;
				MainModule.SystemErrorHandler(e.Error, "WorkerCompleted", ModuleName, false, ref BlankVariable);
			}
			else if (!e.Cancelled)
			{
				// The worker's Result is a pair: Item1 says whether unknown codes were found, and
				// Item2 is the isolate count. With no Result the defaults are false and 0.
				var resultValues = new Tuple<bool, long>(false, 0L);

				if (e.Result != null)
				{
					resultValues = (Tuple<bool, long>)e.Result;
				}

				if (!Globals.SystemCancelConversion && !Globals.UserCancelConversion)
				{
					//Show a message based on how long it took and any warnings
					string CompletionMessage = TorroTec.TorroTec_Resources.Resources.TheConversionHasBeenCompleted + "    " + DateTime.Now.ToString("t");
					string TimeElaspedMessage = string.Empty;
					var elapsedTime = _conversionTimer.Elapsed;
					// Elapsed time is shown as hh:mm:ss, with a day count in front when it passes
					// 24 hours. Example: 1 day 2 h 3 min 4 s gives "1 <Days>, 02:03:04", and 75
					// minutes gives "01:15:00".
					if (elapsedTime.Days > 0)
					{
						TimeElaspedMessage = $"{elapsedTime.Days} {TorroTec.TorroTec_Resources.Resources.Days}, {elapsedTime.Hours:00}:{elapsedTime.Minutes:00}:{elapsedTime.Seconds:00}";
					}
					else
					{
						TimeElaspedMessage = $"{elapsedTime.Hours:00}:{elapsedTime.Minutes:00}:{elapsedTime.Seconds:00}";
					}
					CompletionMessage += "\r\n" + TorroTec.TorroTec_Resources.Resources.TimeElapsed + "    " + TimeElaspedMessage;

					CompletionMessage += "\r\n" + TorroTec.TorroTec_Resources.Resources.NumberOfIsolates + " = " + resultValues.Item2;

					string OutputFileWithPath = OutputFileNameTextBox.Text.Trim();
					// The completion form that names the output file is used only when that file
					// exists. Otherwise a plain message box shows the same text.
					if (!Globals.UserCancelConversion && !Globals.SystemCancelConversion && System.IO.File.Exists(OutputFileWithPath))
					{
						using (ConversionCompletedForm tf = new ConversionCompletedForm(CompletionMessage, OutputFileWithPath))
						{
							TorroTec.FormHelper.ShowModalChild(this, tf, false, FormStartPosition.CenterParent);
						}
					}
					else
					{
						MessageBox.Show(this, CompletionMessage);
					}
				}

				// This runs even after a user or system cancellation, as long as the worker itself
				// did not report Cancelled.
				if (resultValues.Item1)
				{
					string CompletionMessage = TorroTec.TorroTec_Resources.Resources.BacLinkDidNotUnderstandAllOfTheCodesInYourDataFile + "\r\n\r\n" + TorroTec.TorroTec_Resources.Resources.DoYouWantToReviewTheNewCodes;
					if (MessageBox.Show(this, CompletionMessage, TorroTec.TorroTec_Resources.Resources.DefineCodes, MessageBoxButtons.YesNo) == DialogResult.Yes)
					{
						using (NewCodeSummary tf = new NewCodeSummary(true, this))
						{
							TorroTec.FormHelper.ShowModalChild(this, tf, false, FormStartPosition.CenterParent);
						}
					}
				}
			}

			// Checked after every outcome, errors included, because codes defined during this run
			// are only used by a later conversion.
			if (Globals.UserHasDefinedCode)
			{
				string CompletionMessage = TorroTec.TorroTec_Resources.Resources.YouDefinedSomeNewCodes + "\r\r";
				CompletionMessage += TorroTec.TorroTec_Resources.Resources.IfYouWantToIncludeTheseCodesInTheNewDataFileYouShouldConvertTheFileAgain;
				MessageBox.Show(this, CompletionMessage, TorroTec.Properties.Resources.NonTranslatedResources.BacLink_SoftwareTitle, MessageBoxButtons.OK);
			}

			this.Enabled = true;
			this.Activate();
			BeginConversionButton.Focus();
		}

		/// <summary>
		/// Appends under _syncObject because ImportRoutines can raise ConversionMessage from the
		/// worker thread while another append is in progress.
		/// </summary>
		private void HandlePrevisibleMessages(string displayMessage)
		{
			lock (_syncObject)
			{
				_previsibleMessages.AppendLine(displayMessage);
			}
		}
		
		#endregion

		#endregion

		#region "More button controls"

		/// <summary>
		/// Wired to the output text box's Leave event. It swaps the typed extension for
		/// FileExtensions.SQLite. Example: C:\Data\lab.txt becomes C:\Data\lab plus that extension.
		/// Text ending in a separator has an empty file name and is left unchanged.
		/// </summary>
		private void OutputFileFormatComboBox_SelectedIndexChanged(object eventSender, System.EventArgs eventArgs)
		{
			string outputConfigValue = OutputFileNameTextBox.Text;
			if (!string.IsNullOrWhiteSpace(outputConfigValue))
			{
				string dataFilename = System.IO.Path.GetFileName(outputConfigValue);
				string dataFileName = System.IO.Path.GetFileNameWithoutExtension(outputConfigValue) + TorroTec.FileExtensions.SQLite;
				if (dataFilename.Length > 0)
					OutputFileNameTextBox.Text = outputConfigValue.Replace(dataFilename, dataFileName);
			}
		}

		/// <summary>
		/// The chosen range is copied into the global date settings only on OK. The table box is
		/// rebuilt either way, holding just the current range text, which is then selected.
		/// </summary>
		private void SelectDatesButton_Click(object eventSender, System.EventArgs eventArgs)
		{
			using (SelectDatesForm sd = new SelectDatesForm(Globals.InputDatesDefineRange, Globals.InputDataStartDate, Globals.InputDataEndDate))
			{
				if (TorroTec.FormHelper.ShowModalChild(this, sd, false, FormStartPosition.CenterParent) == DialogResult.OK)
				{
					sd.RetrieveSettings(ref Globals.InputDatesDefineRange, ref Globals.InputDataStartDate, ref Globals.InputDataEndDate, ref Globals.InputDatesRangeDisplay);
				}
			}

			ref ComboBox withBlock = ref cmbTableName;
			withBlock.Items.Clear();
			withBlock.Items.Add(Globals.InputDatesRangeDisplay);
			withBlock.SelectedIndex = 0;
		}
		
		/// <summary>
		/// Runs on Enter and MouseDown. Strings.InStr is 1-based and returns 0 when the text is not
		/// found, hence the -1. Example: in "C:\Data\*.*" "*.*" is found at 9, so characters 8–10
		/// are selected and the next keystroke replaces the wildcard. Text without "*" puts the
		/// caret at the end.
		/// </summary>
		private void Entering_InputFileNameTextBox(object eventSender, System.EventArgs eventArgs)
		{
			string inputFilenameConfigValue = InputFileNameTextBox.Text;
			
			int WildCardLeadingPeriodLocation = Strings.InStr(inputFilenameConfigValue, "*.*");
			int WildCardNoPeriodLocation = Strings.InStr(inputFilenameConfigValue, "*");
			
			if (WildCardLeadingPeriodLocation != 0)
			{
				InputFileNameTextBox.SelectionStart = WildCardLeadingPeriodLocation - 1;
				InputFileNameTextBox.SelectionLength = 3;
			}
			else if (WildCardNoPeriodLocation != 0)
			{
				InputFileNameTextBox.SelectionStart = WildCardNoPeriodLocation - 1;
				InputFileNameTextBox.SelectionLength = 1;
			}
			else
			{
				InputFileNameTextBox.SelectionStart = Strings.Len(InputFileNameTextBox.Text);
				InputFileNameTextBox.SelectionLength = 0;
			}

		}
		
		/// <summary>
		/// Same rule as for the input box: "*.*" is selected first, otherwise a lone "*", otherwise
		/// the caret goes to the end of the text.
		/// </summary>
		private void Entering_OutputFileNameTextBox(object eventSender, System.EventArgs eventArgs)
		{
			string fileName = OutputFileNameTextBox.Text;
			
			int WildCardLeadingPeriodLocation = Strings.InStr(fileName, "*.*");
			int WildCardNoPeriodLocation = Strings.InStr(fileName, "*");
			
			if (WildCardLeadingPeriodLocation != 0)
			{
				OutputFileNameTextBox.SelectionStart = WildCardLeadingPeriodLocation - 1;
				OutputFileNameTextBox.SelectionLength = 3;
			}
			else if (WildCardNoPeriodLocation != 0)
			{
				OutputFileNameTextBox.SelectionStart = WildCardNoPeriodLocation - 1;
				OutputFileNameTextBox.SelectionLength = 1;
			}
			else
			{
				OutputFileNameTextBox.SelectionStart = OutputFileNameTextBox.Text.Length;
				OutputFileNameTextBox.SelectionLength = 0;
			}

		}
		
		/// <summary>
		/// Lets the user pick an input file, starting from the configured location. The picked file
		/// then drives the table list, the Dates button and, when the file changed, a new default
		/// output path.
		/// </summary>
		private void BrowseForInputFileButton_Click(object sender, System.EventArgs e)
		{
			bool Cancel = false;

			string Path = Globals.BaclinkConfig.ImportFile.DataFileLocation;
			string FileName = Globals.BaclinkConfig.ImportFile.DataFileName;
			
			//Used to store the values if a user presses cancel
			string savedPath = Path;
			if (string.IsNullOrEmpty(savedPath))
			{
				savedPath = string.Empty;
			}
			string savedFileName = FileName;
			if (string.IsNullOrEmpty(savedFileName))
			{
				savedFileName = string.Empty;
			}
			
			string InitDir = Path;
			if (string.IsNullOrEmpty(InitDir))
			{
				InitDir = Globals.ApplicationDataPath;
			}
			
			string filter = string.Empty;
			// A configured wildcard name adds its own filter before the all-files entry. Example:
			// "*.txt" gives "<DataFiles> (*.txt)|*.txt|<AllFiles> (*.*)|*.*".
			if (!string.IsNullOrEmpty(Globals.BaclinkConfig.ImportFile.DataFileName) && Globals.BaclinkConfig.ImportFile.DataFileName.Contains("*"))
			{
				filter = string.Format("{0} ({1})|{1}|", TorroTec.TorroTec_Resources.Resources.DataFiles, Globals.BaclinkConfig.ImportFile.DataFileName.Trim());
			}
			filter += string.Format("{0} (*.*)|*.*", TorroTec.TorroTec_Resources.Resources.AllFiles);
			
			try
			{
				this.Cursor = Cursors.WaitCursor;
				MainModule.FileOpenDialog(ref Path, ref FileName, ref InitDir, filter, ref Cancel);
			}
			finally
			{
				this.Cursor = Cursors.Arrow;
			}
			
			this.ActiveControl = ConfigurationsListView;
			// Only an empty file name from the dialog leaves the form unchanged. A returned name
			// is written back to the global import settings.
			if (!string.IsNullOrEmpty(FileName))
			{
				InputFileNameTextBox.Text = Path + FileName;
				
				bool configMode = false;
				ComboBox tableNameComboBox = cmbTableName;
				Label tableNameLabel = InputTableNameLabel;
				bool updateTables = true;
				MainModule.EnableTableName(ref configMode, ref tableNameComboBox, ref tableNameLabel, ref FileName, ref Path, ref updateTables);
				cmbTableName = tableNameComboBox;
				InputTableNameLabel = tableNameLabel;
				SelectDatesButton.Visible = cmbTableName.Visible && !BacLinkInputFileFormats.ExcelFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat);

				Globals.BaclinkConfig.ImportFile.DataFileName = FileName;
				Globals.BaclinkConfig.ImportFile.DataFileLocation = Path;
				
				// The output path is regenerated only when the folder or file differs from the
				// configured one, so re-picking the same file keeps a custom output name.
				if ((Path ?? "") != (savedPath ?? "") || (FileName ?? "") != (savedFileName ?? ""))
				{
					string newExt = TorroTec.FileExtensions.SQLite;
					
					
					string fPath = Globals.BaclinkConfig.ExportFile.DataFileLocation;
					if (string.IsNullOrEmpty(fPath))
					{
						fPath = Globals.ApplicationDataPath;
					}

					string selectedTableName = string.Empty;
					// The sheet name is added to the output name only for Excel formats that offer
					// more than one table.
					if (BacLinkInputFileFormats.ExcelFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat) && cmbTableName.Items.Count > 1)
					{					
						selectedTableName = cmbTableName.SelectedItem.ToString();
					}

					var outputFileName = MainModule.GenerateDefaultOutputFileName(Globals.BaclinkConfig.CountryCode, Globals.BaclinkConfig.LaboratoryCode, FileName, newExt, selectedTableName);
					fPath += outputFileName;
					OutputFileNameTextBox.Text = fPath;

				}
			}

		}
		
		/// <summary>
		/// Lets the user pick the output file. The filter comes from a wildcard export name, or
		/// "*.sqlite" when none is set.
		/// </summary>
		private void BrowseForOutputFileButton_Click(object sender, System.EventArgs e)
		{
			string FileFilter;
			if (!string.IsNullOrEmpty(Globals.BaclinkConfig.ExportFile.DataFileName) && Globals.BaclinkConfig.ExportFile.DataFileName.Contains("*"))
			{
				FileFilter = Globals.BaclinkConfig.ExportFile.DataFileName.Trim();
			}
			else
			{
				FileFilter = "*.sqlite";
			}

			string dataFilterDescription = string.Format("{0} ({1})|{1}|{2} (*.*)|*.*", TorroTec.TorroTec_Resources.Resources.DataFiles, FileFilter, TorroTec.TorroTec_Resources.Resources.AllFiles);

			string fileDirectory;
			// A missing or blank export folder falls back to a Data subfolder of the configuration
			// folder.
			if (string.IsNullOrEmpty(Globals.BaclinkConfig.ExportFile.DataFileLocation) || !System.IO.Directory.Exists(Globals.BaclinkConfig.ExportFile.DataFileLocation))
			{
				fileDirectory = Globals.BaclinkConfig.ConfigurationFilePath + "Data\\";
			}
			else
			{
				fileDirectory = Globals.BaclinkConfig.ExportFile.DataFileLocation;
			}

			string savedPath = fileDirectory;
			
			string fileName = string.Empty;
			bool Cancel = false;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				MainModule.FileSaveDialog(ref fileDirectory, ref fileName, ref savedPath, dataFilterDescription, ref Cancel, false);
			}
			finally
			{
				this.Cursor = Cursors.Arrow;
			}

			// On OK the global export name and folder are always updated. The text box changes
			// only when a file name came back.
			if (!Cancel)
			{
				this.ActiveControl = ConfigurationsListView;
				
				if (!string.IsNullOrEmpty(fileName))
				{
					OutputFileNameTextBox.Text = fileDirectory + fileName;
				}

				Globals.BaclinkConfig.ExportFile.DataFileName = fileName;
				Globals.BaclinkConfig.ExportFile.DataFileLocation = fileDirectory;
			}

		}

		/// <summary>
		/// Clearing the selection disables Edit and Delete. Any selection reloads the chosen
		/// configuration through OnChange.
		/// </summary>
		private void ConfigurationsListViewExt_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(ConfigurationsListView.SelectedItems.Count == 0)
			{
				EditFormatButton.Enabled = false;
				DeleteFormatButton.Enabled = false;
			}
			else
			{
				this.OnChange();
			}
		}

		#endregion

	}

}
