/*
 * Converts a user-chosen set of older data files into SQLite files on a BackgroundWorker while the
 * dialog stays responsive. DataFilesButton_Click opens a file picker and UpdateTableWithSelections
 * mirrors the picks into a two-column table bound to the grid, where only the output name can be
 * edited. BeginConversionButton_Click checks for outputs that would be overwritten, then starts
 * ConvertFiles, which converts up to two files at once and may back up the originals. Throughout,
 * FileSelections[0] is not a data file: entry i (i ≥ 1) pairs with table row i - 1. Any code that
 * adds or removes selections or rows must keep that pairing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using TorroTec.Properties.Resources;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
	public partial class UpgradeFilesToSQLite : FormTemplate
	{
		#region Member variables

		/// <summary>
		/// Runs ConvertFiles off the UI thread; its progress and completion events come back on the
		/// UI thread because it is started from a button click.
		/// </summary>
		private readonly BackgroundWorker _workerThread;

		/// <summary>
		/// Subfolder created beside each original file when the backup option is checked.
		/// </summary>
		const string BackupFolderName = "Backup";

		#endregion

		#region Public methods

		/// <summary>
		/// The favorites list is passed by ref but only stored here; DataFilesButton_Click later
		/// replaces the stored reference with the picker's list.
		/// </summary>
		public UpgradeFilesToSQLite(string dataDir, string labName_, string labCode_, Dictionary<string, bool> tempFiles_,
			string tempDir_, ref List<Tuple<string, string>> datafileFavoriteLocations_, Encoding dBaseEncoding_)
		{
			InitializeComponent();

			CurrentFolder = dataDir;
			LabName = labName_;
			LabCode = labCode_;
			TempFiles = tempFiles_;
			TempDirectory = tempDir_;
			DataFileFavoriteLocations = datafileFavoriteLocations_;
			dBaseEncoding = dBaseEncoding_;

			// Both columns are strings; OutputFile holds only a file name, which ConvertFiles
			// joins to the input file's folder.
			SelectedFilesDataTable.Columns.AddRange(new[]
			{
				new DataColumn(ColumnNames.InputFile, typeof(string)),
				new DataColumn(ColumnNames.OutputFile, typeof(string))
			});

			SelectedFilesDataGrid.DataSource = SelectedFilesDataTable;

			SelectedFilesDataGrid.Columns[ColumnNames.InputFile].HeaderText =
				string.Format("{0} - {1}", Resources.CALNEVIOData, NonTranslatedResources.dBASE);
			SelectedFilesDataGrid.Columns[ColumnNames.InputFile].ReadOnly = true;
			SelectedFilesDataGrid.Columns[ColumnNames.OutputFile].HeaderText =
				string.Format("{0} - {1}", Resources.CALNEVIOData, NonTranslatedResources.SQLite);
			SelectedFilesDataGrid.Columns[ColumnNames.OutputFile].ReadOnly = false;

			// Cancellation support is what lets FormClosingHandler ask the worker to stop.
			_workerThread = new BackgroundWorker
			{
				WorkerReportsProgress = true,
				WorkerSupportsCancellation = true
			};
			_workerThread.DoWork += ConvertFiles;
			_workerThread.ProgressChanged += HandleWorkerProgress;
			_workerThread.RunWorkerCompleted += HandleWorkerCompletion;
		}

		#endregion

		#region Private methods & functions

		/// <summary>
		/// Column names shared by the DataTable and the bound grid columns, so one name indexes
		/// both.
		/// </summary>
		private static class ColumnNames
		{
			public static string InputFile { get; private set; } = "InputFile";
			public static string OutputFile { get; private set; } = "OutputFile";
		}

		private void LoadForm(object s, EventArgs e)
		{
			// Columns only exist after the DataSource binding, so they are sized once here at
			// load.
			GridResize(null, null);
		}

		private string CurrentFolder { get; set; }

		private string LabName { get; set; }
		private string LabCode { get; set; }

		private Dictionary<string, bool> TempFiles { get; set; }
		private string TempDirectory { get; set; }

		private List<Tuple<string, string>> DataFileFavoriteLocations { get; set; }

		private FileNameInfo[] FileSelections { get; set; } = Array.Empty<FileNameInfo>();

		private DataTable SelectedFilesDataTable { get; set; } = new DataTable();

		private bool FormCloseRequestedByUser { get; set; }
		private Encoding dBaseEncoding { get; set; }

		private void DataFilesButton_Click(object sender, EventArgs e)
		{
			// The picker starts from the current selections, folder and favorites, so reopening it
			// keeps earlier choices.
			using (var fileSelector = new FileSelection(FileSelections, DataFileFormats.CALNEVIO,
				CurrentFolder, LabName, LabCode,
				false, false, true,
				DataFileFavoriteLocations))
			{
				if (FormHelper.ShowModalChild(this, fileSelector, false, FormStartPosition.CenterParent) == DialogResult.OK)
				{
					var selectedFiles = FileSelections;
					var initialDataDirectory = CurrentFolder;
					var switchToActiveData = false;
					var currentDataFileFavoriteLocations = DataFileFavoriteLocations;

					// switchToActiveData is read back but not used by this dialog.
					fileSelector.RetrieveFormOptions(ref selectedFiles, ref initialDataDirectory, ref switchToActiveData,
						ref currentDataFileFavoriteLocations);

					FileSelections = selectedFiles;
					CurrentFolder = initialDataDirectory;
					DataFileFavoriteLocations = currentDataFileFavoriteLocations;

					UpdateTableWithSelections();
				}
			}
		}

		/// <summary>
		/// Runs while a cell is validated. An empty output name is replaced by the default built
		/// from the input name, as in UpdateTableWithSelections. A name lacking the SQLite
		/// extension gets it appended, so "mydata" becomes "mydata" plus FileExtensions.SQLite.
		/// </summary>
		private void OutputFileNameChanged(object s, DataGridViewCellValidatingEventArgs e)
		{
			// Position of OutputFile in the grid, matching the column order added in the
			// constructor.
			const int OutputFileIndex = 1;

			if (e.ColumnIndex == OutputFileIndex)
			{
				var enteredValue = e.FormattedValue.ToString();
				if (string.IsNullOrEmpty(enteredValue))
				{
					MessageBox.Show(Resources.ThisIsNotAValidFileName);

					var originalFileName = SelectedFilesDataTable.Rows[e.RowIndex][0].ToString();

					if (originalFileName.EndsWith(FileExtensions.dBASE, StringComparison.InvariantCultureIgnoreCase))
					{
						originalFileName = originalFileName.Substring(0, originalFileName.Length - FileExtensions.dBASE.Length);
					}
					else if (originalFileName.EndsWith(FileExtensions.Access, StringComparison.InvariantCultureIgnoreCase))
					{
						originalFileName = originalFileName.Substring(0, originalFileName.Length - FileExtensions.Access.Length);
					}

					SelectedFilesDataTable.Rows[e.RowIndex][e.ColumnIndex] = originalFileName + FileExtensions.SQLite;
				}
				else if (!enteredValue.EndsWith(FileExtensions.SQLite, StringComparison.InvariantCultureIgnoreCase))
				{
					SelectedFilesDataTable.Rows[e.RowIndex][e.ColumnIndex] = enteredValue + FileExtensions.SQLite;
				}
			}
		}

		private void BeginConversionButton_Click(object sender, EventArgs e)
		{
			FileConversionProgressBar.Value = 0;
			ConversionProgressMessageLabel.Text = "0%";

			FileConversionProgressBar.Visible = true;
			ConversionProgressMessageLabel.Visible = true;

			var existingOutputFiles = new List<string>();

			// Table row i - 1 holds the output name for FileSelections[i]; with three entries,
			// rows 0 and 1 are checked.
			for (int i = 1, count = FileSelections.Count() - 1; i <= count; ++i)
			{
				var outputFile = FileSelections[i].FilePath + DatabaseHelper.NullSafeString(SelectedFilesDataTable.Rows[i - 1][ColumnNames.OutputFile]);

				if (File.Exists(outputFile))
				{
					existingOutputFiles.Add(outputFile);
				}
			}

			if (existingOutputFiles.Count > 0 &&
			    MessageBox.Show(String.Join(Environment.NewLine, existingOutputFiles), Resources.OverwriteTheFollowingOutputFiles,
				    MessageBoxButtons.YesNo) == DialogResult.No)
			{
				return;
			}

			// Only entry 0 present means nothing to convert.
			if (FileSelections.Count() <= 1) // contains no data files
			{
				MessageBox.Show(Resources.SelectDataFiles);
				return;
			}

			ToggleInterface(false);

			// The UI culture is passed in so the worker thread formats and reads resources the
			// same way.
			_workerThread.RunWorkerAsync(Application.CurrentCulture);
		}

		private void GridResize(object s, EventArgs e)
		{
			if (SelectedFilesDataGrid.Columns.Count > 0)
			{
				// Splits the width in two, giving any odd pixel to the output column: 671 becomes
				// 335 and 336.
				var usableGridWidth = SelectedFilesDataGrid.GetUsableGridWidth();

				var gridHalfWidth = usableGridWidth / 2;

				SelectedFilesDataGrid.Columns[ColumnNames.InputFile].Width = gridHalfWidth;
				SelectedFilesDataGrid.Columns[ColumnNames.OutputFile].Width = usableGridWidth - gridHalfWidth;
			}
		}

		private void HandleWorkerProgress(object s, ProgressChangedEventArgs e)
		{
			FileConversionProgressBar.Value = e.ProgressPercentage;
			ConversionProgressMessageLabel.Text = $"{e.ProgressPercentage}%";
		}

		private void HandleWorkerCompletion(object s, RunWorkerCompletedEventArgs e)
		{
			// Set by FormClosingHandler; closing now succeeds because the worker is no longer
			// busy.
			if (FormCloseRequestedByUser)
			{
				Close();
				return;
			}

			if (e.Error != null)
			{
				ConversionProgressMessageLabel.Text = Resources.ThereWasAnErrorDuringTheConversion;

				// e.Error.Message is the list of failed paths built at the end of ConvertFiles.
				MessageBox.Show(Resources.TheFollowingFilesCouldNotBeConverted + Environment.NewLine + e.Error.Message,
					Resources.ThereWasAnErrorDuringTheConversion, MessageBoxButtons.OK);

				ToggleInterface(true);
			}
			else
			{
				ConversionProgressMessageLabel.Text = Resources.TheConversionHasBeenCompleted;
				FileConversionProgressBar.Value = 100;

				MessageBox.Show(Resources.TheConversionHasBeenCompleted);

				SelectedFilesDataTable.Rows.Clear();
				// A one-element array restores the empty state, in which only the non-data slot 0
				// exists.
				FileSelections = new FileNameInfo[1];

				ToggleInterface(true);
			}
		}

		private void FormClosingHandler(object s, FormClosingEventArgs e)
		{
			// While busy the close is always refused here; a later Close from
			// HandleWorkerCompletion finishes the job.
			if (_workerThread.IsBusy)
			{
				// Ask the user if he wants to cancel the current operation.
				// If he chooses "yes", cancel the conversion and close the window once it has stopped, otherwise, keep the dialog open
				if (MessageBox.Show(Resources.DoYouWantToCancelTheConversion,
					Resources.Cancel, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					// If the user cancels the operation this variable need to be switched to "true" before cancelling the worker thread.
					// When cancelling the operation, the only the code in the "RunWorkerCompleted" event will execute.
					FormCloseRequestedByUser = true;

					// Prevents a second cancel request while the worker winds down.
					Cancel_Button.Enabled = false;

					_workerThread.CancelAsync();
					ConversionProgressMessageLabel.Text = Resources.PleaseWait;
				}

				e.Cancel = true;
			}
		}

		private void UpdateTableWithSelections()
		{
			SelectedFilesDataTable.Rows.Clear();

			var alreadyUpdatedFiles = new List<string>();

			// Iterates a copy because FileSelections is reassigned inside the loop.
			foreach (var selectedFile in FileSelections.Skip(1).ToArray())
			{
				// SQLite files are removed from FileSelections rather than given a row, so row i -
				// 1 keeps matching entry i.
				if (selectedFile.FileName.IsSQLite())
				{
					alreadyUpdatedFiles.Add(selectedFile.FullPath);
					var fileSelectionsList = FileSelections.ToList();
					fileSelectionsList.Remove(selectedFile);
					FileSelections = fileSelectionsList.ToArray();
				}
				else
				{
					var newFileRow = SelectedFilesDataTable.NewRow();

					newFileRow[ColumnNames.InputFile] = selectedFile.FileName;

					// Default output name: the input name with a trailing dBASE or Access
					// extension stripped, plus the SQLite extension.
					var selectedOutputFileName = selectedFile.FileName;
					if (selectedOutputFileName.EndsWith(FileExtensions.dBASE, StringComparison.InvariantCultureIgnoreCase))
					{
						selectedOutputFileName = selectedOutputFileName.Substring(0, selectedOutputFileName.Length - FileExtensions.dBASE.Length);
					}
					else if (selectedOutputFileName.EndsWith(FileExtensions.Access, StringComparison.InvariantCultureIgnoreCase))
					{
						selectedOutputFileName = selectedOutputFileName.Substring(0, selectedOutputFileName.Length - FileExtensions.Access.Length);
					}

					newFileRow[ColumnNames.OutputFile] = selectedOutputFileName + FileExtensions.SQLite;

					SelectedFilesDataTable.Rows.Add(newFileRow);
				}
			}

			if (alreadyUpdatedFiles.Count > 0)
			{
				MessageBox.Show(Resources.TheFollowingFilesAlreadyHaveTheSQLiteStructureNoConversionIsNecessary + Environment.NewLine + Environment.NewLine + String.Join(Environment.NewLine, alreadyUpdatedFiles));
			}
		}

		/// <summary>
		/// Cancel_Button is left out so the user can still close or cancel during a conversion.
		/// </summary>
		private void ToggleInterface(bool enableControls)
		{
			DoNotMoveTheOriginalFilesRadioButton.Enabled = enableControls;
			MoveTheOriginalFilesToBackupFoldersRadioButton.Enabled = enableControls;
			DataFilesButton.Enabled = enableControls;
			SelectedFilesDataGrid.Enabled = enableControls;
			BeginConversionButton.Enabled = enableControls;
		}

		private void ConvertFiles(object s, DoWorkEventArgs e)
		{
			Thread.CurrentThread.CurrentCulture = (CultureInfo)e.Argument;
			Thread.CurrentThread.CurrentUICulture = (CultureInfo)e.Argument;

			var lockVar = new object();
			var completedFiles = 0;
			var failedFiles = new List<string>();

			// Indexes run from 1 to Count - 1, skipping slot 0; at most two files convert at the
			// same time.
			Parallel.For(1, FileSelections.Count(), new ParallelOptions { MaxDegreeOfParallelism = 2 },
				(index) =>
			{
				// Starts as an empty placeholder so the catch block can read FullPath even if the
				// failure comes before the assignment.
				var selectedFile = new FileNameInfo("", "");

				try
				{
					if (_workerThread.CancellationPending) return;

					selectedFile = FileSelections[index];

					var outputFile = selectedFile.FilePath + DatabaseHelper.NullSafeString(SelectedFilesDataTable.Rows[index - 1][ColumnNames.OutputFile]);

					if (File.Exists(outputFile))
					{
						// Any existing output is deleted first; the user agreed to the overwrite
						// in BeginConversionButton_Click.
						File.Delete(outputFile);
					}

					// The boolean is true only when exactly one data file is selected.
					SQLite_Database.ConvertFileToSQLite(selectedFile, outputFile, FileSelections.Count() - 1 == 1, dBaseEncoding);

					// Cleanup, backup and progress are skipped for a file if cancellation was
					// requested during its conversion.
					if (!_workerThread.CancellationPending)
					{
						// Remove the temp copy of the file.
						if (!selectedFile.FileName.IsAccess())
						{
							FileHelper.RemoveTempFile(selectedFile.FullPath, TempFiles, TempDirectory, false);
						}

						if (MoveTheOriginalFilesToBackupFoldersRadioButton.Checked)
						{
							// The backup folder sits inside the file's own folder, since FilePath
							// is joined to names without a separator.
							var filePath = $"{selectedFile.FilePath}{BackupFolderName}\\";
							if (!Directory.Exists(filePath))
							{
								Directory.CreateDirectory(filePath);
							}

							var outputFileName = selectedFile.FileName;

							if (File.Exists(filePath + outputFileName))
							{
								// Avoids a clash with an earlier backup by adding a timestamp
								// suffix to the name.
								outputFileName += DateTime.Now.ToString("_yyyyMMdd-HHmmss.bak");
							}

							File.Move(selectedFile.FullPath, filePath + outputFileName);
						}

						// The counter is shared by the parallel iterations, so it changes only
						// under the lock.
						lock (lockVar)
						{
							++completedFiles;
						}

						// Percent of data files done: with three files the reports are 33, 66 and
						// 100.
						_workerThread.ReportProgress(completedFiles * 100 / (FileSelections.Count() - 1));
					}
				}
				catch (Exception)
				{
					lock (lockVar)
					{
						failedFiles.Add(selectedFile.FullPath);
					}
				}
			});

			if (failedFiles.Count > 0)
			{
				// Failures do not stop the other files; they are collected and raised once,
				// reaching HandleWorkerCompletion as e.Error.
				throw new Exception(string.Join(Environment.NewLine, failedFiles));
			}
		}

		private void SQLitePageLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			e.Link.Visited = true;
			// LinkData is the link text added in ApplyTranslations; Process.Start hands it to the
			// shell to open.
			System.Diagnostics.Process.Start(e.Link.LinkData.ToString());
		}

		#endregion
	}
}
