/*
 * Lets the user pick a report from four tabs (standard Excel/screen, standard Word/PDF, a folder
 * of user-defined reports, DHIS2), choose an output type and file, set optional restrictions, and
 * run the report on a BackgroundWorker. FormLoadHandler resets the shared analysis globals and
 * subscribes to static progress events. cmdBeginAnalysis_Click validates the choices, fills the
 * report path and name, the output choice and _quickAnalysisOutputFileInfo, then starts
 * RunAnalyses. RunAnalyses saves the globals, may filter the data to a temporary file, dispatches
 * the report and restores the globals. Combo and list positions are tied to the three index enums.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;
using Application = System.Windows.Forms.Application;

namespace CALNEVIO
{

	/// <summary>
	/// Depends heavily on shared Globals state: the chosen organisms, criteria and one-per-patient
	/// options live there, and the form both edits them through child dialogs and saves and
	/// restores them around each run.
	/// </summary>
	internal class QuickAnalysisSelection : FormTemplate
	{

		/// <summary>
		/// Each value equals a list position on the Excel/screen tab, in the numeric-prefix order
		/// of the report files.
		/// </summary>
		private enum ExcelAndScreenReportIndicies
		{
			/// <summary>
			/// Values run from 0 to 4 in declaration order. They are compared with
			/// ListViewItem.Index and used as dictionary keys, so ExcelAndScreenListView must hold
			/// exactly this many reports in this order.
			/// </summary>
			PatientAndSampleStatistics,
			OrganismAndAntibioticStatistics,
			MicrobiologicalAlerts,
			Antibiogram,
			CyretixReport_StandardOutput
		}

		/// <summary>
		/// Each value equals a list position on the Word/PDF tab.
		/// </summary>
		private enum WordAndPdfReportIndicies
		{
			/// <summary>
			/// Values run from 0 to 5. AmassReport (4) is the only report mapped to PDF output.
			/// Every other value maps to Word.
			/// </summary>
			EpidemiologyReport,
			TestPracticesAndQualityReport,
			AntibiogramReport,
			QuarivanReport,
			AmassReport,
			CyretixReport
		}

		/// <summary>
		/// Each value equals a position in OutputFileTypeComboBox, as filled by
		/// FillOutputDestinations.
		/// </summary>
		private enum OutputIndicies
		{
			/// <summary>
			/// Screen is 0, Excel 1, Access 2, Word 3, PDF 4 and SQLite 5. GetDefaultOutputFilename
			/// and cmdBeginAnalysis_Click both switch on these same numbers.
			/// </summary>
			Screen,
			Excel,
			Access,
			Word,
			PDF,
			SQLite
		}

		/// <summary>
		/// Owns ListViewImageList, which is created with this container, so Dispose releases it
		/// with the container.
		/// </summary>
		private IContainer components;
		/// <summary>
		/// Every control is created, positioned and wired to its handler in InitializeComponent.
		/// ApplyTranslations then replaces the designer text with translated resources.
		/// </summary>
		public Button _cmdBrowse_0;
		public Button UserDefinedReportsCopyButton;
		public Button UserDefinedReportsDeleteReportButton;
		public Button cmdEdit;
		public Button cmdNewReport;
		public ComboBox OutputFileTypeComboBox;
		public TextBox txtOutputFilename;
		public Button OutputFileBrowseButton;
		public Label lblFileName;
		public Label lblOutputDestinations;
		public Button IsolateCriteriaButton;
		public Button cmdSelectFiles;
		public Button cmdCancel;
		public Button cmdExit;
		public Button cmdBeginAnalysis;
		public Label _lblIntroduction_1;
		public Label _lblIntroduction_0;
		public Label AnalysisInProgressLabel;
		internal TabControl MainTabControl;
		internal TabPage ExcelAndScreenReportsTab;
		internal TabPage UserDefinedReportsTab;
		internal ListView ExcelAndScreenListView;
		internal ListView UserDefinedReportsListView;
		internal Label UserDefinedCurrentReportPathLabel;
		internal ColumnHeader ReportNameColumn;
		internal ColumnHeader ReportNameCol;
		public Button ExcelAndScreenOptionsButton;
		public Button UserDefinedRenameButton;
		internal Label AnalysisSummaryMessageLabel;
		internal TabPage DHIS2_Tab;
		internal ListView DHIS2_ListView;
		internal ColumnHeader ColumnHeader1;
		internal Button SelectOrganismsButton;
		public Button OnePerPatientButton;
		internal Panel OutputFilePanel;
		internal Panel InputFileAndFiltersPanel;
		internal ImageList ListViewImageList;
		internal Label OptionalFiltersLabel;
		internal TabPage WordAndPdfReportsTab;
		internal ListView WordReportsListView;
		internal ColumnHeader ColumnHeader2;
		public Button WordAndPdfAboutButton;
		public Button WordAndPdfOptionsButton;

		/// <summary>
		/// Passed to SystemErrorHandler so errors raised by the worker are reported under this
		/// form's name.
		/// </summary>
		const string ModuleName = "QuickAnalysisSelection";

		/// <summary>
		/// With label L, name N and a count of 1234, this gives "L        N = 1,234" in an English
		/// culture. A count of 0 gives "L        N = ".
		/// </summary>
		private const string NoMessageFormatString = "{0}        {1} = {2:#,###}";
		/// <summary>
		/// Has the same shape as NoMessageFormatString, with an extra message after " - ". For
		/// example, L, M, N and 1500 give "L - M      N = 1,500".
		/// </summary>
		private const string MessageFormatString = "{0} - {1}      {2} = {3:#,###}";

		/// <summary>
		/// Holds the chosen data files as a one-based array with slot 0 unused. During a run,
		/// RunAnalyses may swap in a one-entry filtered list, then puts the user's list back.
		/// </summary>
		private FileNameInfo[] _quickAnalysisFiles;

		/// <summary>
		/// These fields are filled at the start of RunAnalyses and written back to Globals in its
		/// finally block. They mean nothing outside a run.
		/// </summary>
		private Analysis _localAnalysis;
		private AnalysisOptions _localAnalysisOptions;
		private Organism[] _localAnalysisOrganisms;
		private Criteria[] _localCriteria;
		private Criteria[] _localDrugCriteria;
		private Criteria[] _localDrugCriteriaAbridged;
		/// <summary>
		/// Filled from Globals.s_labDataFields in FormLoadHandler and handed by ref to
		/// IsolateCriteriaList.GetIsolateCriteria, which builds the isolate restrictions from these
		/// names, types, lengths and descriptions.
		/// </summary>
		private string[] _localExportLabFieldNames;
		private string[] _localExportFieldTypes;
		private int[]? _localExportFieldLengths;
		private string[] _localExportFieldDescriptions;
		/// <summary>
		/// Antibiogram defaults are a minimum of 20 isolates and 20 percent. They are edited
		/// through OptionsButton_Click and passed to every standard report generator.
		/// </summary>
		private int _antibiogramMinimumNumberOfIsolates = 20;
		private int _antibiogramMinimumPercentageOfIsolates = 20;
		/// <summary>
		/// The intrinsic-resistance flag is passed to the Word generators directly. For the Excel
		/// antibiogram, it is copied into the global AMR engine configuration only for the length
		/// of the run.
		/// </summary>
		private bool _antibiogramUseNonResistantStatistics = false;
		private bool _antibiogramUseIntrinsicResistanceRules = false;

		/// <summary>
		/// Only ever set to empty, in UserDefinedReportsListView_SelectedIndexChanged. It is then
		/// passed to FillOutputDestinations, so that call always builds the six-item list.
		/// </summary>
		private string _outputFileFormat;
		/// <summary>
		/// The folder shown on the user-defined tab. It starts as s_applicationMacroPathDefault on
		/// load and follows the browse, new, edit, copy and delete actions.
		/// </summary>
		private string _currentReportPath;

		/// <summary>
		/// Set in FormLoadHandler to the index of the matching lab field, or left at 0 when no
		/// field matches.
		/// </summary>
		private int _specimenDateFieldNumber;
		private int _dateDataEntryFieldNumber;

		/// <summary>
		/// Replaced by a new instance at each Begin click. It collects the output format, the
		/// export path and name, the AMASS flag and the DHIS2 options, and is passed to whichever
		/// report generator runs.
		/// </summary>
		private AnalysisExportFiles _quickAnalysisOutputFileInfo;

		/// <summary>
		/// Set only when replacing an existing Data Quality Word output has been confirmed. It is
		/// cleared at the start of every run.
		/// </summary>
		private string? _confirmedDataQualityOutputPath = null;

		/// <summary>
		/// Not null only between starting a run and WorkerThreadCompleted. CancelThreadOnFormClose
		/// uses it to tell whether a run is still busy.
		/// </summary>
		private BackgroundWorker _workerThread;

		/// <summary>
		/// Both sets are built once in the constructor and shared as values in the output-type
		/// dictionaries, so every macro-driven report allows the same four outputs.
		/// </summary>
		private HashSet<int> MacroDrivenOutputTypes { get; set; }
		private HashSet<int> WordReportOutputTypes { get; set; }

		//Dropdown should contain at least one valid choice for each report
		private Dictionary<int, HashSet<int>> ExcelAndScreenOutputTypes { get; set; }

		//Dropdown should contain at least one valid choice for each report
		private Dictionary<int, HashSet<int>> WordAndPdfOutputTypes { get; set; }

		//Indices for reports that can be rendered in Microsoft Word
		private HashSet<int> WordReports { get; set; }

		/// <summary>
		/// Set to NotSet at each Begin click, then to Screen or File by the combo switch. If the
		/// combo index matches no case, it stays NotSet.
		/// </summary>
		private OutputModes QuickAnalysisOutputChoice { get; set; }

		/// <summary>
		/// The "ERROR"/−1 value marks that no special report type has been chosen.
		/// </summary>
		private StandardReportOutput.SpecialReportTypes.SpecialReportType ReportType { get; set; } = new StandardReportOutput.SpecialReportTypes.SpecialReportType("ERROR", -1);

		/// <summary>
		/// Always ends with a directory separator once a report is chosen. ReportFilePath +
		/// ReportFileName is then compared by exact string with the template paths below.
		/// </summary>
		private string ReportFilePath { get; set; } = string.Empty;

		private string ReportFileName { get; set; } = string.Empty;

		/// <summary>
		/// All template paths are built once, when the form is created, from
		/// Globals.ApplicationStandardReportsMacroTemplatePath plus each library's ReportFileName.
		/// RunAnalyses compares them with the selected report to pick a Word generator.
		/// </summary>
		private string EpidemiologyReportFileName { get; set; } = Globals.ApplicationStandardReportsMacroTemplatePath + EPI_DQ_ReportLibrary.EpidemiologyReport.ReportFileName;

		private string AntibiogramWordReportFileName { get; set; } = Globals.ApplicationStandardReportsMacroTemplatePath + EPI_DQ_ReportLibrary.AntibiogramWord.ReportFileName;

		private string DataQualityReportFileName { get; set; } = Globals.ApplicationStandardReportsMacroTemplatePath + EPI_DQ_ReportLibrary.DataQualityReport.ReportFileName;

		private string QUARIVAN_ReportFileName { get; set; } = Globals.ApplicationStandardReportsMacroTemplatePath + EPI_DQ_ReportLibrary.QUARIVAN_EpidemiologyReport.ReportFileName;
		private string PNG_ReportFileName { get; set; } = Globals.ApplicationStandardReportsMacroTemplatePath + EPI_DQ_ReportLibrary.MIMETIA_EpidemiologyReport.ReportFileName;
		private string CYRETIX_ReportFileName { get; set; } = Globals.ApplicationStandardReportsMacroTemplatePath + EPI_DQ_ReportLibrary.CYRETIX_EpidemiologyReport.ReportFileName;

		/// <summary>
		/// The name contains "(Excel)", so InitializeStandardReportLists places this report on the
		/// Excel/screen tab.
		/// </summary>
		private const string AntibiogramExcelReportFileName = "4. Antibiogram (Excel).rpt";

		/// <summary>
		/// Must stay equal to the template path plus AntibiogramExcelReportFileName, because it is
		/// compared by exact string with the selected report's full path.
		/// </summary>
		private string AntibiogramExcelReportFileNameAndPath { get; set; } = Globals.ApplicationStandardReportsMacroTemplatePath + "4. Antibiogram (Excel).rpt";

		/// <summary>
		/// The order matters. The controls must exist before the output-type maps and report lists
		/// are built, and the lists must be filled before any tab or selection handler reads them.
		/// </summary>
		public QuickAnalysisSelection() : base()
		{
			this.InitializeComponent();
			// PDF and Word are left out, so cmbOutputDestinations_SelectedIndexChanged rejects
			// either one for any Excel/screen report.
			this.MacroDrivenOutputTypes = new HashSet<int> { (int)OutputIndicies.Screen, (int)OutputIndicies.Excel, (int)OutputIndicies.Access, (int)OutputIndicies.SQLite };
			this.WordReportOutputTypes = new HashSet<int> { (int)OutputIndicies.Word };

			this.ExcelAndScreenOutputTypes = new Dictionary<int, HashSet<int>>
			{
				{ (int)ExcelAndScreenReportIndicies.PatientAndSampleStatistics, this.MacroDrivenOutputTypes },
				{ (int)ExcelAndScreenReportIndicies.OrganismAndAntibioticStatistics, this.MacroDrivenOutputTypes },
				{ (int)ExcelAndScreenReportIndicies.MicrobiologicalAlerts, this.MacroDrivenOutputTypes },
				{ (int)ExcelAndScreenReportIndicies.CyretixReport_StandardOutput, this.MacroDrivenOutputTypes },
				{ (int)ExcelAndScreenReportIndicies.Antibiogram, this.MacroDrivenOutputTypes }
			};
			// Keys are Word/PDF list positions. AMASS gets its own PDF-only set and every other
			// report shares the Word-only set.
			this.WordAndPdfOutputTypes = new Dictionary<int, HashSet<int>>
			{
				{ (int)WordAndPdfReportIndicies.EpidemiologyReport, this.WordReportOutputTypes },
				{ (int)WordAndPdfReportIndicies.TestPracticesAndQualityReport, this.WordReportOutputTypes },
				{ (int)WordAndPdfReportIndicies.AntibiogramReport, this.WordReportOutputTypes },
				{ (int)WordAndPdfReportIndicies.QuarivanReport, this.WordReportOutputTypes },
				{ (int)WordAndPdfReportIndicies.AmassReport, new HashSet<int> { (int)OutputIndicies.PDF } },
				{ (int)WordAndPdfReportIndicies.CyretixReport, this.WordReportOutputTypes }
			};
			// Used only by the Word validation in cmdBeginAnalysis_Click. AMASS is left out, so
			// Word output is refused for it even though it sits on the same tab.
			this.WordReports = new HashSet<int>
			{
				(int)WordAndPdfReportIndicies.EpidemiologyReport,
				(int)WordAndPdfReportIndicies.TestPracticesAndQualityReport,
				(int)WordAndPdfReportIndicies.QuarivanReport,
				(int)WordAndPdfReportIndicies.AntibiogramReport,
				(int)WordAndPdfReportIndicies.CyretixReport
			};

			// Fills both standard lists from the template folder. Their positions are what the
			// index enums and the output-type dictionaries key on.
			this.InitializeStandardReportLists();
			string reportFileName = string.Empty;
			// An empty file name matches no report, so PopulateReportsList falls back to selecting
			// the first user-defined report. The default macro path is passed by ref, but
			// PopulateReportsList only reads it.
			this.PopulateReportsList(this.UserDefinedReportsListView, this.UserDefinedCurrentReportPathLabel, ref Globals.s_applicationMacroPathDefault, ref reportFileName);
			this.UserDefinedReportsListView.SmallImageList = this.ListViewImageList;
			// Replaces the designer's plain ascending sort with the comparer that
			// SortUserDefinedList later reconfigures per column.
			this.UserDefinedReportsListView.ListViewItemSorter = new ListViewItemComparer();
			string path = Globals.ApplicationDHIS2_MacroTemplatePath;
			// DHIS2 reports have no path label. The path is passed by ref, so a local copy keeps
			// the global unchanged.
			this.PopulateReportsList(this.DHIS2_ListView, null, ref path, ref reportFileName);
			// The DHIS2 list shares the image list and sorter type, but no column-click handler is
			// wired for it, so it keeps the comparer's initial order.
			this.DHIS2_ListView.SmallImageList = this.ListViewImageList;
			this.DHIS2_ListView.ListViewItemSorter = new ListViewItemComparer();
		}

		/// <summary>
		/// Follows the standard designer disposal pattern. Only the components container is
		/// released here, and the base form disposes the controls it holds.
		/// </summary>
		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout code. Each handler is attached right after its control is created, and
		/// the form's Load and Closing handlers are attached at the end, after layout resumes.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.components = new Container();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(QuickAnalysisSelection));
			this._cmdBrowse_0 = new Button();
			this._cmdBrowse_0.Click += new EventHandler(this.BrowseForReportDirectory);
			this.UserDefinedReportsCopyButton = new Button();
			this.UserDefinedReportsCopyButton.Click += new EventHandler(this.UserDefinedReportsCopyButton_Click);
			this.UserDefinedReportsDeleteReportButton = new Button();
			this.UserDefinedReportsDeleteReportButton.Click += new EventHandler(this.UserDefinedReportsDeleteReportButton_Click);
			this.cmdEdit = new Button();
			this.cmdEdit.Click += new EventHandler(this.cmdEdit_Click);
			this.cmdNewReport = new Button();
			this.cmdNewReport.Click += new EventHandler(this.cmdNewReport_Click);
			this.OutputFileTypeComboBox = new ComboBox();
			this.OutputFileTypeComboBox.SelectedIndexChanged += new EventHandler(this.cmbOutputDestinations_SelectedIndexChanged);
			this.txtOutputFilename = new TextBox();
			this.OutputFileBrowseButton = new Button();
			this.OutputFileBrowseButton.Click += new EventHandler(this.CmdBrowse_1_Click);
			this.lblFileName = new Label();
			this.lblOutputDestinations = new Label();
			this.IsolateCriteriaButton = new Button();
			this.IsolateCriteriaButton.Click += new EventHandler(this.IsolateCriteriaButton_Click);
			this.cmdSelectFiles = new Button();
			this.cmdSelectFiles.Click += new EventHandler(this.cmdSelectFiles_Click);
			this.cmdCancel = new Button();
			this.cmdCancel.Click += new EventHandler(this.cmdCancel_Click);
			this.cmdExit = new Button();
			this.cmdExit.Click += new EventHandler(this.cmdExit_Click);
			this.cmdBeginAnalysis = new Button();
			this.cmdBeginAnalysis.Click += new EventHandler(this.cmdBeginAnalysis_Click);
			this._lblIntroduction_1 = new Label();
			this._lblIntroduction_0 = new Label();
			this.AnalysisInProgressLabel = new Label();
			this.MainTabControl = new TabControl();
			this.MainTabControl.SelectedIndexChanged += new EventHandler(this.TabChanged);
			this.MainTabControl.KeyDown += new KeyEventHandler(this.F2_ButtonPressed);
			this.ExcelAndScreenReportsTab = new TabPage();
			this.ExcelAndScreenOptionsButton = new Button();
			this.ExcelAndScreenOptionsButton.Click += new EventHandler(this.OptionsButton_Click);
			this.ExcelAndScreenListView = new ListView();
			this.ExcelAndScreenListView.SelectedIndexChanged += new EventHandler(this.ExcelAndScreenReportsListView_SelectedIndexChanged);
			this.ExcelAndScreenListView.Resize += new EventHandler(this.ResizeListViewColumns);
			this.ReportNameColumn = new ColumnHeader();
			this.WordAndPdfReportsTab = new TabPage();
			this.WordAndPdfAboutButton = new Button();
			this.WordAndPdfAboutButton.Click += new EventHandler(this.WordAndPdfAboutButton_Click);
			this.WordAndPdfOptionsButton = new Button();
			this.WordAndPdfOptionsButton.Click += new EventHandler(this.OptionsButton_Click);
			this.WordReportsListView = new ListView();
			this.WordReportsListView.SelectedIndexChanged += new EventHandler(this.WordAndPdfReportsListView_SelectedIndexChanged);
			this.ColumnHeader2 = new ColumnHeader();
			this.UserDefinedReportsTab = new TabPage();
			this.UserDefinedRenameButton = new Button();
			this.UserDefinedRenameButton.Click += new EventHandler(this.UserDefinedRenameButton_Click);
			this.UserDefinedCurrentReportPathLabel = new Label();
			this.UserDefinedReportsListView = new ListView();
			this.UserDefinedReportsListView.AfterLabelEdit += new LabelEditEventHandler(this.UserDefinedReportNameEdited);
			this.UserDefinedReportsListView.SelectedIndexChanged += new EventHandler(this.UserDefinedReportsListView_SelectedIndexChanged);
			this.UserDefinedReportsListView.Resize += new EventHandler(this.ResizeListViewColumns);
			this.UserDefinedReportsListView.ColumnClick += new ColumnClickEventHandler(this.SortUserDefinedList);
			this.ReportNameCol = new ColumnHeader();
			this.DHIS2_Tab = new TabPage();
			this.DHIS2_ListView = new ListView();
			this.ColumnHeader1 = new ColumnHeader();
			this.AnalysisSummaryMessageLabel = new Label();
			this.SelectOrganismsButton = new Button();
			this.SelectOrganismsButton.Click += new EventHandler(this.SelectOrganismsButton_Click);
			this.OnePerPatientButton = new Button();
			this.OnePerPatientButton.Click += new EventHandler(this.OnePerPatientButton_Click);
			this.OutputFilePanel = new Panel();
			this.InputFileAndFiltersPanel = new Panel();
			this.OptionalFiltersLabel = new Label();
			this.ListViewImageList = new ImageList(this.components);
			this.MainTabControl.SuspendLayout();
			this.ExcelAndScreenReportsTab.SuspendLayout();
			this.WordAndPdfReportsTab.SuspendLayout();
			this.UserDefinedReportsTab.SuspendLayout();
			this.DHIS2_Tab.SuspendLayout();
			this.OutputFilePanel.SuspendLayout();
			this.InputFileAndFiltersPanel.SuspendLayout();
			this.SuspendLayout();
			//
			// _cmdBrowse_0
			//
			this._cmdBrowse_0.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this._cmdBrowse_0.BackColor = System.Drawing.SystemColors.Control;
			this._cmdBrowse_0.Cursor = Cursors.Default;
			this._cmdBrowse_0.Font = this.Font;
			this._cmdBrowse_0.ForeColor = System.Drawing.SystemColors.ControlText;
			this._cmdBrowse_0.Location = new System.Drawing.Point(963, 345);
			this._cmdBrowse_0.Margin = new Padding(4, 5, 4, 5);
			this._cmdBrowse_0.Name = "_cmdBrowse_0";
			this._cmdBrowse_0.RightToLeft = RightToLeft.No;
			this._cmdBrowse_0.Size = new System.Drawing.Size(171, 35);
			this._cmdBrowse_0.TabIndex = 6;
			this._cmdBrowse_0.Text = "Browse";
			this._cmdBrowse_0.UseVisualStyleBackColor = true;
			//
			// UserDefinedReportsCopyButton
			//
			this.UserDefinedReportsCopyButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.UserDefinedReportsCopyButton.BackColor = System.Drawing.SystemColors.Control;
			this.UserDefinedReportsCopyButton.Cursor = Cursors.Default;
			this.UserDefinedReportsCopyButton.Font = this.Font;
			this.UserDefinedReportsCopyButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.UserDefinedReportsCopyButton.Location = new System.Drawing.Point(963, 188);
			this.UserDefinedReportsCopyButton.Margin = new Padding(4, 5, 4, 5);
			this.UserDefinedReportsCopyButton.Name = "UserDefinedReportsCopyButton";
			this.UserDefinedReportsCopyButton.RightToLeft = RightToLeft.No;
			this.UserDefinedReportsCopyButton.Size = new System.Drawing.Size(171, 35);
			this.UserDefinedReportsCopyButton.TabIndex = 5;
			this.UserDefinedReportsCopyButton.Text = "&Copy";
			this.UserDefinedReportsCopyButton.UseVisualStyleBackColor = true;
			//
			// UserDefinedReportsDeleteReportButton
			//
			this.UserDefinedReportsDeleteReportButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.UserDefinedReportsDeleteReportButton.BackColor = System.Drawing.SystemColors.Control;
			this.UserDefinedReportsDeleteReportButton.Cursor = Cursors.Default;
			this.UserDefinedReportsDeleteReportButton.Font = this.Font;
			this.UserDefinedReportsDeleteReportButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.UserDefinedReportsDeleteReportButton.Location = new System.Drawing.Point(963, 143);
			this.UserDefinedReportsDeleteReportButton.Margin = new Padding(4, 5, 4, 5);
			this.UserDefinedReportsDeleteReportButton.Name = "UserDefinedReportsDeleteReportButton";
			this.UserDefinedReportsDeleteReportButton.RightToLeft = RightToLeft.No;
			this.UserDefinedReportsDeleteReportButton.Size = new System.Drawing.Size(171, 35);
			this.UserDefinedReportsDeleteReportButton.TabIndex = 4;
			this.UserDefinedReportsDeleteReportButton.Text = "Delete";
			this.UserDefinedReportsDeleteReportButton.UseVisualStyleBackColor = true;
			//
			// cmdEdit
			//
			this.cmdEdit.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.cmdEdit.BackColor = System.Drawing.SystemColors.Control;
			this.cmdEdit.Cursor = Cursors.Default;
			this.cmdEdit.Font = this.Font;
			this.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdEdit.Location = new System.Drawing.Point(963, 54);
			this.cmdEdit.Margin = new Padding(4, 5, 4, 5);
			this.cmdEdit.Name = "cmdEdit";
			this.cmdEdit.RightToLeft = RightToLeft.No;
			this.cmdEdit.Size = new System.Drawing.Size(171, 35);
			this.cmdEdit.TabIndex = 2;
			this.cmdEdit.Text = "&Edit";
			this.cmdEdit.UseVisualStyleBackColor = true;
			//
			// cmdNewReport
			//
			this.cmdNewReport.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.cmdNewReport.BackColor = System.Drawing.SystemColors.Control;
			this.cmdNewReport.Cursor = Cursors.Default;
			this.cmdNewReport.Font = this.Font;
			this.cmdNewReport.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdNewReport.Location = new System.Drawing.Point(963, 9);
			this.cmdNewReport.Margin = new Padding(4, 5, 4, 5);
			this.cmdNewReport.Name = "cmdNewReport";
			this.cmdNewReport.RightToLeft = RightToLeft.No;
			this.cmdNewReport.Size = new System.Drawing.Size(171, 35);
			this.cmdNewReport.TabIndex = 1;
			this.cmdNewReport.Text = "&New report";
			this.cmdNewReport.UseVisualStyleBackColor = true;
			//
			// OutputFileTypeComboBox
			//
			this.OutputFileTypeComboBox.AutoCompleteMode = AutoCompleteMode.Suggest;
			this.OutputFileTypeComboBox.AutoCompleteSource = AutoCompleteSource.ListItems;
			this.OutputFileTypeComboBox.BackColor = System.Drawing.SystemColors.Window;
			this.OutputFileTypeComboBox.Cursor = Cursors.Default;
			this.OutputFileTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			this.OutputFileTypeComboBox.Font = this.Font;
			this.OutputFileTypeComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
			this.OutputFileTypeComboBox.Location = new System.Drawing.Point(142, 5);
			this.OutputFileTypeComboBox.Margin = new Padding(4, 5, 4, 5);
			this.OutputFileTypeComboBox.Name = "OutputFileTypeComboBox";
			this.OutputFileTypeComboBox.RightToLeft = RightToLeft.No;
			this.OutputFileTypeComboBox.Size = new System.Drawing.Size(229, 28);
			this.OutputFileTypeComboBox.TabIndex = 0;
			//
			// txtOutputFilename
			//
			this.txtOutputFilename.AcceptsReturn = true;
			this.txtOutputFilename.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.txtOutputFilename.BackColor = System.Drawing.SystemColors.Window;
			this.txtOutputFilename.Cursor = Cursors.IBeam;
			this.txtOutputFilename.Font = this.Font;
			this.txtOutputFilename.ForeColor = System.Drawing.SystemColors.WindowText;
			this.txtOutputFilename.Location = new System.Drawing.Point(142, 45);
			this.txtOutputFilename.Margin = new Padding(4, 5, 4, 5);
			this.txtOutputFilename.MaxLength = 0;
			this.txtOutputFilename.Name = "txtOutputFilename";
			this.txtOutputFilename.RightToLeft = RightToLeft.No;
			this.txtOutputFilename.Size = new System.Drawing.Size(844, 26);
			this.txtOutputFilename.TabIndex = 1;
			this.txtOutputFilename.Text = "txtOutputFilename";
			//
			// OutputFileBrowseButton
			//
			this.OutputFileBrowseButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.OutputFileBrowseButton.BackColor = System.Drawing.SystemColors.Control;
			this.OutputFileBrowseButton.Cursor = Cursors.Default;
			this.OutputFileBrowseButton.Font = this.Font;
			this.OutputFileBrowseButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.OutputFileBrowseButton.Location = new System.Drawing.Point(996, 40);
			this.OutputFileBrowseButton.Margin = new Padding(4, 5, 4, 5);
			this.OutputFileBrowseButton.Name = "OutputFileBrowseButton";
			this.OutputFileBrowseButton.RightToLeft = RightToLeft.No;
			this.OutputFileBrowseButton.Size = new System.Drawing.Size(153, 37);
			this.OutputFileBrowseButton.TabIndex = 2;
			this.OutputFileBrowseButton.Text = "Browse";
			this.OutputFileBrowseButton.UseVisualStyleBackColor = true;
			//
			// lblFileName
			//
			this.lblFileName.AutoSize = true;
			this.lblFileName.BackColor = System.Drawing.SystemColors.Control;
			this.lblFileName.Cursor = Cursors.Default;
			this.lblFileName.Font = this.Font;
			this.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblFileName.Location = new System.Drawing.Point(8, 49);
			this.lblFileName.Margin = new Padding(4, 0, 4, 0);
			this.lblFileName.Name = "lblFileName";
			this.lblFileName.RightToLeft = RightToLeft.No;
			this.lblFileName.Size = new System.Drawing.Size(78, 20);
			this.lblFileName.TabIndex = 16;
			this.lblFileName.Text = "File name";
			//
			// lblOutputDestinations
			//
			this.lblOutputDestinations.AutoSize = true;
			this.lblOutputDestinations.BackColor = System.Drawing.SystemColors.Control;
			this.lblOutputDestinations.Cursor = Cursors.Default;
			this.lblOutputDestinations.Font = this.Font;
			this.lblOutputDestinations.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblOutputDestinations.Location = new System.Drawing.Point(4, 9);
			this.lblOutputDestinations.Margin = new Padding(4, 0, 4, 0);
			this.lblOutputDestinations.Name = "lblOutputDestinations";
			this.lblOutputDestinations.RightToLeft = RightToLeft.No;
			this.lblOutputDestinations.Size = new System.Drawing.Size(58, 20);
			this.lblOutputDestinations.TabIndex = 14;
			this.lblOutputDestinations.Text = "Output";
			//
			// IsolateCriteriaButton
			//
			this.IsolateCriteriaButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.IsolateCriteriaButton.BackColor = System.Drawing.SystemColors.Control;
			this.IsolateCriteriaButton.Cursor = Cursors.Default;
			this.IsolateCriteriaButton.Font = this.Font;
			this.IsolateCriteriaButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.IsolateCriteriaButton.Location = new System.Drawing.Point(633, 5);
			this.IsolateCriteriaButton.Margin = new Padding(4, 5, 4, 5);
			this.IsolateCriteriaButton.Name = "IsolateCriteriaButton";
			this.IsolateCriteriaButton.RightToLeft = RightToLeft.No;
			this.IsolateCriteriaButton.Size = new System.Drawing.Size(189, 35);
			this.IsolateCriteriaButton.TabIndex = 2;
			this.IsolateCriteriaButton.Text = "&Isolates";
			this.IsolateCriteriaButton.UseVisualStyleBackColor = true;
			//
			// cmdSelectFiles
			//
			this.cmdSelectFiles.BackColor = System.Drawing.SystemColors.Control;
			this.cmdSelectFiles.Cursor = Cursors.Default;
			this.cmdSelectFiles.Font = this.Font;
			this.cmdSelectFiles.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdSelectFiles.Location = new System.Drawing.Point(4, 5);
			this.cmdSelectFiles.Margin = new Padding(4, 5, 4, 5);
			this.cmdSelectFiles.Name = "cmdSelectFiles";
			this.cmdSelectFiles.RightToLeft = RightToLeft.No;
			this.cmdSelectFiles.Size = new System.Drawing.Size(207, 35);
			this.cmdSelectFiles.TabIndex = 0;
			this.cmdSelectFiles.Text = "&Data files";
			this.cmdSelectFiles.UseVisualStyleBackColor = true;
			//
			// cmdCancel
			//
			this.cmdCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
			this.cmdCancel.Cursor = Cursors.Default;
			this.cmdCancel.Font = this.Font;
			this.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdCancel.Location = new System.Drawing.Point(621, 669);
			this.cmdCancel.Margin = new Padding(4, 5, 4, 5);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.RightToLeft = RightToLeft.No;
			this.cmdCancel.Size = new System.Drawing.Size(180, 37);
			this.cmdCancel.TabIndex = 3;
			this.cmdCancel.Text = "&Cancel";
			this.cmdCancel.UseVisualStyleBackColor = true;
			this.cmdCancel.Visible = false;
			//
			// cmdExit
			//
			this.cmdExit.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.cmdExit.BackColor = System.Drawing.SystemColors.Control;
			this.cmdExit.Cursor = Cursors.Default;
			this.cmdExit.DialogResult = DialogResult.Cancel;
			this.cmdExit.Font = this.Font;
			this.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdExit.Location = new System.Drawing.Point(999, 669);
			this.cmdExit.Margin = new Padding(4, 5, 4, 5);
			this.cmdExit.Name = "cmdExit";
			this.cmdExit.RightToLeft = RightToLeft.No;
			this.cmdExit.Size = new System.Drawing.Size(180, 37);
			this.cmdExit.TabIndex = 5;
			this.cmdExit.Text = "E&xit";
			this.cmdExit.UseVisualStyleBackColor = true;
			//
			// cmdBeginAnalysis
			//
			this.cmdBeginAnalysis.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.cmdBeginAnalysis.BackColor = System.Drawing.SystemColors.Control;
			this.cmdBeginAnalysis.Cursor = Cursors.Default;
			this.cmdBeginAnalysis.Font = this.Font;
			this.cmdBeginAnalysis.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdBeginAnalysis.Location = new System.Drawing.Point(810, 669);
			this.cmdBeginAnalysis.Margin = new Padding(4, 5, 4, 5);
			this.cmdBeginAnalysis.Name = "cmdBeginAnalysis";
			this.cmdBeginAnalysis.RightToLeft = RightToLeft.No;
			this.cmdBeginAnalysis.Size = new System.Drawing.Size(180, 37);
			this.cmdBeginAnalysis.TabIndex = 4;
			this.cmdBeginAnalysis.Text = "&Begin analysis";
			this.cmdBeginAnalysis.UseVisualStyleBackColor = true;
			//
			// _lblIntroduction_1
			//
			this._lblIntroduction_1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this._lblIntroduction_1.BackColor = System.Drawing.SystemColors.Control;
			this._lblIntroduction_1.Cursor = Cursors.Default;
			this._lblIntroduction_1.Font = this.Font;
			this._lblIntroduction_1.ForeColor = System.Drawing.SystemColors.ControlText;
			this._lblIntroduction_1.Location = new System.Drawing.Point(16, 46);
			this._lblIntroduction_1.Margin = new Padding(4, 0, 4, 0);
			this._lblIntroduction_1.Name = "_lblIntroduction_1";
			this._lblIntroduction_1.RightToLeft = RightToLeft.No;
			this._lblIntroduction_1.Size = new System.Drawing.Size(1162, 26);
			this._lblIntroduction_1.TabIndex = 1;
			this._lblIntroduction_1.Text = "You may define a new report or select one of the reports listed below.";
			//
			// _lblIntroduction_0
			//
			this._lblIntroduction_0.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this._lblIntroduction_0.BackColor = System.Drawing.SystemColors.Control;
			this._lblIntroduction_0.Cursor = Cursors.Default;
			this._lblIntroduction_0.Font = this.Font;
			this._lblIntroduction_0.ForeColor = System.Drawing.SystemColors.ControlText;
			this._lblIntroduction_0.Location = new System.Drawing.Point(20, 11);
			this._lblIntroduction_0.Margin = new Padding(4, 0, 4, 0);
			this._lblIntroduction_0.Name = "_lblIntroduction_0";
			this._lblIntroduction_0.RightToLeft = RightToLeft.No;
			this._lblIntroduction_0.Size = new System.Drawing.Size(1158, 26);
			this._lblIntroduction_0.TabIndex = 0;
			this._lblIntroduction_0.Text = "A report is a collection of several analyses.";
			//
			// AnalysisInProgressLabel
			//
			this.AnalysisInProgressLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.AnalysisInProgressLabel.BackColor = System.Drawing.SystemColors.Control;
			this.AnalysisInProgressLabel.Cursor = Cursors.Default;
			this.AnalysisInProgressLabel.Font = this.Font;
			this.AnalysisInProgressLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.AnalysisInProgressLabel.Location = new System.Drawing.Point(18, 643);
			this.AnalysisInProgressLabel.Margin = new Padding(4, 0, 4, 0);
			this.AnalysisInProgressLabel.Name = "AnalysisInProgressLabel";
			this.AnalysisInProgressLabel.RightToLeft = RightToLeft.No;
			this.AnalysisInProgressLabel.Size = new System.Drawing.Size(1161, 20);
			this.AnalysisInProgressLabel.TabIndex = 24;
			this.AnalysisInProgressLabel.Text = "Analysis in progress.....";
			this.AnalysisInProgressLabel.Visible = false;
			//
			// MainTabControl
			//
			this.MainTabControl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.MainTabControl.Controls.Add(this.ExcelAndScreenReportsTab);
			this.MainTabControl.Controls.Add(this.WordAndPdfReportsTab);
			this.MainTabControl.Controls.Add(this.UserDefinedReportsTab);
			this.MainTabControl.Controls.Add(this.DHIS2_Tab);
			this.MainTabControl.Location = new System.Drawing.Point(18, 77);
			this.MainTabControl.Margin = new Padding(4, 5, 4, 5);
			this.MainTabControl.Name = "MainTabControl";
			this.MainTabControl.SelectedIndex = 0;
			this.MainTabControl.Size = new System.Drawing.Size(1161, 377);
			this.MainTabControl.TabIndex = 0;
			//
			// ExcelAndScreenReportsTab
			//
			this.ExcelAndScreenReportsTab.Controls.Add(this.ExcelAndScreenOptionsButton);
			this.ExcelAndScreenReportsTab.Controls.Add(this.ExcelAndScreenListView);
			this.ExcelAndScreenReportsTab.Location = new System.Drawing.Point(4, 29);
			this.ExcelAndScreenReportsTab.Margin = new Padding(4, 5, 4, 5);
			this.ExcelAndScreenReportsTab.Name = "ExcelAndScreenReportsTab";
			this.ExcelAndScreenReportsTab.Padding = new Padding(4, 5, 4, 5);
			this.ExcelAndScreenReportsTab.Size = new System.Drawing.Size(1153, 344);
			this.ExcelAndScreenReportsTab.TabIndex = 0;
			this.ExcelAndScreenReportsTab.Text = "CALNEVIO reports - Excel";
			this.ExcelAndScreenReportsTab.UseVisualStyleBackColor = true;
			//
			// ExcelAndScreenOptionsButton
			//
			this.ExcelAndScreenOptionsButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.ExcelAndScreenOptionsButton.BackColor = System.Drawing.SystemColors.Control;
			this.ExcelAndScreenOptionsButton.Cursor = Cursors.Default;
			this.ExcelAndScreenOptionsButton.Enabled = false;
			this.ExcelAndScreenOptionsButton.Font = this.Font;
			this.ExcelAndScreenOptionsButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ExcelAndScreenOptionsButton.Location = new System.Drawing.Point(972, 9);
			this.ExcelAndScreenOptionsButton.Margin = new Padding(4, 5, 4, 5);
			this.ExcelAndScreenOptionsButton.Name = "ExcelAndScreenOptionsButton";
			this.ExcelAndScreenOptionsButton.RightToLeft = RightToLeft.No;
			this.ExcelAndScreenOptionsButton.Size = new System.Drawing.Size(171, 35);
			this.ExcelAndScreenOptionsButton.TabIndex = 2;
			this.ExcelAndScreenOptionsButton.Text = "Options";
			this.ExcelAndScreenOptionsButton.UseVisualStyleBackColor = true;
			//
			// ExcelAndScreenListView
			//
			this.ExcelAndScreenListView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.ExcelAndScreenListView.Columns.AddRange(new ColumnHeader[] { this.ReportNameColumn });
			this.ExcelAndScreenListView.HideSelection = false;
			this.ExcelAndScreenListView.Location = new System.Drawing.Point(9, 9);
			this.ExcelAndScreenListView.Margin = new Padding(4, 5, 4, 5);
			this.ExcelAndScreenListView.MultiSelect = false;
			this.ExcelAndScreenListView.Name = "ExcelAndScreenListView";
			this.ExcelAndScreenListView.Size = new System.Drawing.Size(949, 322);
			this.ExcelAndScreenListView.TabIndex = 0;
			this.ExcelAndScreenListView.UseCompatibleStateImageBehavior = false;
			this.ExcelAndScreenListView.View = View.Details;
			//
			// ReportNameColumn
			//
			this.ReportNameColumn.Text = "Report name";
			this.ReportNameColumn.Width = 643;
			//
			// WordAndPdfReportsTab
			//
			this.WordAndPdfReportsTab.Controls.Add(this.WordAndPdfAboutButton);
			this.WordAndPdfReportsTab.Controls.Add(this.WordAndPdfOptionsButton);
			this.WordAndPdfReportsTab.Controls.Add(this.WordReportsListView);
			this.WordAndPdfReportsTab.Location = new System.Drawing.Point(4, 29);
			this.WordAndPdfReportsTab.Name = "WordAndPdfReportsTab";
			this.WordAndPdfReportsTab.Padding = new Padding(3);
			this.WordAndPdfReportsTab.Size = new System.Drawing.Size(1153, 344);
			this.WordAndPdfReportsTab.TabIndex = 3;
			this.WordAndPdfReportsTab.Text = "CALNEVIO reports - Microsoft Word";
			this.WordAndPdfReportsTab.UseVisualStyleBackColor = true;
			//
			// WordAndPdfAboutButton
			//
			this.WordAndPdfAboutButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.WordAndPdfAboutButton.BackColor = System.Drawing.SystemColors.Control;
			this.WordAndPdfAboutButton.Cursor = Cursors.Default;
			this.WordAndPdfAboutButton.Font = this.Font;
			this.WordAndPdfAboutButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.WordAndPdfAboutButton.Location = new System.Drawing.Point(974, 54);
			this.WordAndPdfAboutButton.Margin = new Padding(4, 5, 4, 5);
			this.WordAndPdfAboutButton.Name = "WordAndPdfAboutButton";
			this.WordAndPdfAboutButton.RightToLeft = RightToLeft.No;
			this.WordAndPdfAboutButton.Size = new System.Drawing.Size(171, 35);
			this.WordAndPdfAboutButton.TabIndex = 5;
			this.WordAndPdfAboutButton.Text = "&About";
			this.WordAndPdfAboutButton.UseVisualStyleBackColor = true;
			//
			// WordAndPdfOptionsButton
			//
			this.WordAndPdfOptionsButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.WordAndPdfOptionsButton.BackColor = System.Drawing.SystemColors.Control;
			this.WordAndPdfOptionsButton.Cursor = Cursors.Default;
			this.WordAndPdfOptionsButton.Enabled = false;
			this.WordAndPdfOptionsButton.Font = this.Font;
			this.WordAndPdfOptionsButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.WordAndPdfOptionsButton.Location = new System.Drawing.Point(974, 9);
			this.WordAndPdfOptionsButton.Margin = new Padding(4, 5, 4, 5);
			this.WordAndPdfOptionsButton.Name = "WordAndPdfOptionsButton";
			this.WordAndPdfOptionsButton.RightToLeft = RightToLeft.No;
			this.WordAndPdfOptionsButton.Size = new System.Drawing.Size(171, 35);
			this.WordAndPdfOptionsButton.TabIndex = 4;
			this.WordAndPdfOptionsButton.Text = "Options";
			this.WordAndPdfOptionsButton.UseVisualStyleBackColor = true;
			//
			// WordReportsListView
			//
			this.WordReportsListView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.WordReportsListView.Columns.AddRange(new ColumnHeader[] { this.ColumnHeader2 });
			this.WordReportsListView.HideSelection = false;
			this.WordReportsListView.Location = new System.Drawing.Point(8, 9);
			this.WordReportsListView.Margin = new Padding(4, 5, 4, 5);
			this.WordReportsListView.MultiSelect = false;
			this.WordReportsListView.Name = "WordReportsListView";
			this.WordReportsListView.Size = new System.Drawing.Size(949, 322);
			this.WordReportsListView.TabIndex = 1;
			this.WordReportsListView.UseCompatibleStateImageBehavior = false;
			this.WordReportsListView.View = View.Details;
			//
			// ColumnHeader2
			//
			this.ColumnHeader2.Text = "Report name";
			this.ColumnHeader2.Width = 643;
			//
			// UserDefinedReportsTab
			//
			this.UserDefinedReportsTab.Controls.Add(this.UserDefinedRenameButton);
			this.UserDefinedReportsTab.Controls.Add(this.UserDefinedCurrentReportPathLabel);
			this.UserDefinedReportsTab.Controls.Add(this.UserDefinedReportsListView);
			this.UserDefinedReportsTab.Controls.Add(this.cmdNewReport);
			this.UserDefinedReportsTab.Controls.Add(this._cmdBrowse_0);
			this.UserDefinedReportsTab.Controls.Add(this.cmdEdit);
			this.UserDefinedReportsTab.Controls.Add(this.UserDefinedReportsCopyButton);
			this.UserDefinedReportsTab.Controls.Add(this.UserDefinedReportsDeleteReportButton);
			this.UserDefinedReportsTab.Location = new System.Drawing.Point(4, 29);
			this.UserDefinedReportsTab.Margin = new Padding(4, 5, 4, 5);
			this.UserDefinedReportsTab.Name = "UserDefinedReportsTab";
			this.UserDefinedReportsTab.Padding = new Padding(4, 5, 4, 5);
			this.UserDefinedReportsTab.Size = new System.Drawing.Size(1153, 344);
			this.UserDefinedReportsTab.TabIndex = 1;
			this.UserDefinedReportsTab.Text = "User-defined reports";
			this.UserDefinedReportsTab.UseVisualStyleBackColor = true;
			//
			// UserDefinedRenameButton
			//
			this.UserDefinedRenameButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.UserDefinedRenameButton.BackColor = System.Drawing.SystemColors.Control;
			this.UserDefinedRenameButton.Cursor = Cursors.Default;
			this.UserDefinedRenameButton.Font = this.Font;
			this.UserDefinedRenameButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.UserDefinedRenameButton.Location = new System.Drawing.Point(963, 98);
			this.UserDefinedRenameButton.Margin = new Padding(4, 5, 4, 5);
			this.UserDefinedRenameButton.Name = "UserDefinedRenameButton";
			this.UserDefinedRenameButton.RightToLeft = RightToLeft.No;
			this.UserDefinedRenameButton.Size = new System.Drawing.Size(171, 35);
			this.UserDefinedRenameButton.TabIndex = 3;
			this.UserDefinedRenameButton.Text = "&Rename";
			this.UserDefinedRenameButton.UseVisualStyleBackColor = true;
			//
			// UserDefinedCurrentReportPathLabel
			//
			this.UserDefinedCurrentReportPathLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.UserDefinedCurrentReportPathLabel.Location = new System.Drawing.Point(9, 352);
			this.UserDefinedCurrentReportPathLabel.Margin = new Padding(4, 0, 4, 0);
			this.UserDefinedCurrentReportPathLabel.Name = "UserDefinedCurrentReportPathLabel";
			this.UserDefinedCurrentReportPathLabel.Size = new System.Drawing.Size(945, 20);
			this.UserDefinedCurrentReportPathLabel.TabIndex = 11;
			this.UserDefinedCurrentReportPathLabel.Text = "[Report path]";
			//
			// UserDefinedReportsListView
			//
			this.UserDefinedReportsListView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.UserDefinedReportsListView.Columns.AddRange(new ColumnHeader[] { this.ReportNameCol });
			this.UserDefinedReportsListView.HideSelection = false;
			this.UserDefinedReportsListView.LabelEdit = true;
			this.UserDefinedReportsListView.Location = new System.Drawing.Point(9, 9);
			this.UserDefinedReportsListView.Margin = new Padding(4, 5, 4, 5);
			this.UserDefinedReportsListView.MultiSelect = false;
			this.UserDefinedReportsListView.Name = "UserDefinedReportsListView";
			this.UserDefinedReportsListView.Size = new System.Drawing.Size(943, 336);
			this.UserDefinedReportsListView.Sorting = SortOrder.Ascending;
			this.UserDefinedReportsListView.TabIndex = 0;
			this.UserDefinedReportsListView.UseCompatibleStateImageBehavior = false;
			this.UserDefinedReportsListView.View = View.Details;
			//
			// ReportNameCol
			//
			this.ReportNameCol.Text = "Report name";
			this.ReportNameCol.Width = 643;
			//
			// DHIS2_Tab
			//
			this.DHIS2_Tab.Controls.Add(this.DHIS2_ListView);
			this.DHIS2_Tab.Location = new System.Drawing.Point(4, 29);
			this.DHIS2_Tab.Margin = new Padding(4, 5, 4, 5);
			this.DHIS2_Tab.Name = "DHIS2_Tab";
			this.DHIS2_Tab.Padding = new Padding(4, 5, 4, 5);
			this.DHIS2_Tab.Size = new System.Drawing.Size(1153, 344);
			this.DHIS2_Tab.TabIndex = 2;
			this.DHIS2_Tab.Text = "DHIS2";
			this.DHIS2_Tab.UseVisualStyleBackColor = true;
			//
			// DHIS2_ListView
			//
			this.DHIS2_ListView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.DHIS2_ListView.Columns.AddRange(new ColumnHeader[] { this.ColumnHeader1 });
			this.DHIS2_ListView.HideSelection = false;
			this.DHIS2_ListView.Location = new System.Drawing.Point(9, 9);
			this.DHIS2_ListView.Margin = new Padding(4, 5, 4, 5);
			this.DHIS2_ListView.MultiSelect = false;
			this.DHIS2_ListView.Name = "DHIS2_ListView";
			this.DHIS2_ListView.Size = new System.Drawing.Size(1154, 361);
			this.DHIS2_ListView.TabIndex = 1;
			this.DHIS2_ListView.UseCompatibleStateImageBehavior = false;
			this.DHIS2_ListView.View = View.Details;
			//
			// ColumnHeader1
			//
			this.ColumnHeader1.Text = "Report name";
			this.ColumnHeader1.Width = 761;
			//
			// AnalysisSummaryMessageLabel
			//
			this.AnalysisSummaryMessageLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.AnalysisSummaryMessageLabel.Location = new System.Drawing.Point(18, 609);
			this.AnalysisSummaryMessageLabel.Margin = new Padding(4, 0, 4, 0);
			this.AnalysisSummaryMessageLabel.Name = "AnalysisSummaryMessageLabel";
			this.AnalysisSummaryMessageLabel.Size = new System.Drawing.Size(1161, 20);
			this.AnalysisSummaryMessageLabel.TabIndex = 25;
			this.AnalysisSummaryMessageLabel.Text = "Report and macro name";
			this.AnalysisSummaryMessageLabel.Visible = false;
			//
			// SelectOrganismsButton
			//
			this.SelectOrganismsButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.SelectOrganismsButton.Location = new System.Drawing.Point(435, 5);
			this.SelectOrganismsButton.Name = "SelectOrganismsButton";
			this.SelectOrganismsButton.Size = new System.Drawing.Size(190, 35);
			this.SelectOrganismsButton.TabIndex = 1;
			this.SelectOrganismsButton.Text = "Organisms";
			this.SelectOrganismsButton.UseVisualStyleBackColor = true;
			//
			// OnePerPatientButton
			//
			this.OnePerPatientButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.OnePerPatientButton.BackColor = System.Drawing.SystemColors.Control;
			this.OnePerPatientButton.Cursor = Cursors.Default;
			this.OnePerPatientButton.Font = this.Font;
			this.OnePerPatientButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.OnePerPatientButton.Location = new System.Drawing.Point(831, 5);
			this.OnePerPatientButton.Margin = new Padding(4, 5, 4, 5);
			this.OnePerPatientButton.Name = "OnePerPatientButton";
			this.OnePerPatientButton.RightToLeft = RightToLeft.No;
			this.OnePerPatientButton.Size = new System.Drawing.Size(321, 35);
			this.OnePerPatientButton.TabIndex = 3;
			this.OnePerPatientButton.Text = "One per patient";
			this.OnePerPatientButton.UseVisualStyleBackColor = true;
			//
			// OutputFilePanel
			//
			this.OutputFilePanel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.OutputFilePanel.Controls.Add(this.OutputFileBrowseButton);
			this.OutputFilePanel.Controls.Add(this.txtOutputFilename);
			this.OutputFilePanel.Controls.Add(this.OutputFileTypeComboBox);
			this.OutputFilePanel.Controls.Add(this.lblFileName);
			this.OutputFilePanel.Controls.Add(this.lblOutputDestinations);
			this.OutputFilePanel.Location = new System.Drawing.Point(18, 518);
			this.OutputFilePanel.Name = "OutputFilePanel";
			this.OutputFilePanel.Size = new System.Drawing.Size(1156, 86);
			this.OutputFilePanel.TabIndex = 2;
			//
			// InputFileAndFiltersPanel
			//
			this.InputFileAndFiltersPanel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.InputFileAndFiltersPanel.Controls.Add(this.OptionalFiltersLabel);
			this.InputFileAndFiltersPanel.Controls.Add(this.cmdSelectFiles);
			this.InputFileAndFiltersPanel.Controls.Add(this.SelectOrganismsButton);
			this.InputFileAndFiltersPanel.Controls.Add(this.OnePerPatientButton);
			this.InputFileAndFiltersPanel.Controls.Add(this.IsolateCriteriaButton);
			this.InputFileAndFiltersPanel.Location = new System.Drawing.Point(18, 463);
			this.InputFileAndFiltersPanel.Name = "InputFileAndFiltersPanel";
			this.InputFileAndFiltersPanel.Size = new System.Drawing.Size(1156, 48);
			this.InputFileAndFiltersPanel.TabIndex = 1;
			//
			// OptionalFiltersLabel
			//
			this.OptionalFiltersLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.OptionalFiltersLabel.AutoSize = true;
			this.OptionalFiltersLabel.Location = new System.Drawing.Point(232, 12);
			this.OptionalFiltersLabel.Name = "OptionalFiltersLabel";
			this.OptionalFiltersLabel.Size = new System.Drawing.Size(149, 20);
			this.OptionalFiltersLabel.TabIndex = 28;
			this.OptionalFiltersLabel.Text = "Optional restrictions";
			//
			// ListViewImageList
			//
			this.ListViewImageList.ImageStream = (ImageListStreamer)resources.GetObject("ListViewImageList.ImageStream");
			this.ListViewImageList.TransparentColor = System.Drawing.Color.Transparent;
			this.ListViewImageList.Images.SetKeyName(0, "UpArrow.ico");
			this.ListViewImageList.Images.SetKeyName(1, "DownArrow.ico");
			//
			// QuickAnalysisSelection
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(9F, 20F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.cmdExit;
			this.ClientSize = new System.Drawing.Size(1200, 734);
			this.Controls.Add(this.InputFileAndFiltersPanel);
			this.Controls.Add(this.OutputFilePanel);
			this.Controls.Add(this.AnalysisSummaryMessageLabel);
			this.Controls.Add(this.MainTabControl);
			this.Controls.Add(this.AnalysisInProgressLabel);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdExit);
			this.Controls.Add(this.cmdBeginAnalysis);
			this.Controls.Add(this._lblIntroduction_1);
			this.Controls.Add(this._lblIntroduction_0);
			this.Cursor = Cursors.Default;
			this.Location = new System.Drawing.Point(89, 116);
			this.Margin = new Padding(4, 5, 4, 5);
			this.MinimumSize = new System.Drawing.Size(1213, 764);
			this.Name = "QuickAnalysisSelection";
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Quick analysis";
			this.MainTabControl.ResumeLayout(false);
			this.ExcelAndScreenReportsTab.ResumeLayout(false);
			this.WordAndPdfReportsTab.ResumeLayout(false);
			this.UserDefinedReportsTab.ResumeLayout(false);
			this.DHIS2_Tab.ResumeLayout(false);
			this.OutputFilePanel.ResumeLayout(false);
			this.OutputFilePanel.PerformLayout();
			this.InputFileAndFiltersPanel.ResumeLayout(false);
			this.InputFileAndFiltersPanel.PerformLayout();
			this.Load += new EventHandler(this.FormLoadHandler);
			this.Closing += new CancelEventHandler(this.CancelThreadOnFormClose);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Called by the FormTemplate base to replace the designer's English text with resource
		/// strings. The DHIS2 tab label is taken from a non-translated resource.
		/// </summary>
		protected override void ApplyTranslations()
		{
			this.Text = Resources.QuickAnalysis;
			this._cmdBrowse_0.Text = Resources.Browse;
			this.UserDefinedReportsCopyButton.Text = Resources.Copy;
			this.UserDefinedReportsDeleteReportButton.Text = Resources.Delete1;
			this.cmdEdit.Text = Resources.Edit1;
			this.cmdNewReport.Text = Resources.NewReport1;
			this.cmdSelectFiles.Text = Resources.DataFiles1;
			this.OptionalFiltersLabel.Text = Resources.OptionalRestrictions;
			this.SelectOrganismsButton.Text = Resources.Organisms1;
			this.IsolateCriteriaButton.Text = Resources.Isolates1;
			this.OnePerPatientButton.Text = Resources.OnePerPatient_1;
			this.lblOutputDestinations.Text = Resources.Output1;
			this.OutputFileBrowseButton.Text = Resources.Browse;
			this.lblFileName.Text = Resources.FileName1;
			this.cmdCancel.Text = Resources.Cancel1;
			this.cmdExit.Text = Resources.Exit1;
			this.cmdBeginAnalysis.Text = Resources.BeginAnalysis1;
			this._lblIntroduction_1.Text = Resources.YouMayDefineANewReportOrSelectOneOfTheReportsListedBelow;
			this._lblIntroduction_0.Text = Resources.AReportIsACollectionOfSeveralAnalyses;
			this.AnalysisInProgressLabel.Text = Resources.AnalysisInProgress;
			// The two tab captions are built as "<report word> - <output word>", so a translation
			// changes each half separately.
			this.ExcelAndScreenReportsTab.Text = string.Format("{0} - {1}", Resources.CALNEVIOReport, Resources.ScreenAndMicrosoftExcel);
			this.ExcelAndScreenOptionsButton.Text = Resources.Options;
			this.ExcelAndScreenListView.Columns[0].Text = Resources.ReportName;
			this.WordAndPdfReportsTab.Text = string.Format("{0} - {1}", Resources.CALNEVIOReport, Resources.MicrosoftWord);
			this.WordAndPdfOptionsButton.Text = Resources.Options;
			this.WordAndPdfAboutButton.Text = Resources.About1;
			this.WordReportsListView.Columns[0].Text = Resources.ReportName;
			this.UserDefinedReportsTab.Text = Resources.UserDefinedReports;
			this.UserDefinedReportsListView.Columns[0].Text = Resources.ReportName;
			this.UserDefinedRenameButton.Text = Resources.Rename1;
			this.DHIS2_Tab.Text = TorroTec.Properties.Resources.NonTranslatedResources.DHIS2;
			this.DHIS2_ListView.Columns[0].Text = Resources.ReportName;
		}

		/// <summary>
		/// Runs once when the form is shown. It resets the shared analysis state, prepares the
		/// field arrays and locates key lab fields, then subscribes the static progress events.
		/// </summary>
		private void FormLoadHandler(object eventSender, EventArgs eventArgs)
		{
			// A one-slot array has an upper bound of 0, which cmdBeginAnalysis_Click treats as no
			// data files chosen, so files from an earlier visit are not kept.
			this._quickAnalysisFiles = new FileNameInfo[1];
			// Cancel is moved to Exit's X position. ToggleControls hides Exit while a run is busy,
			// so Cancel appears in its place.
			this.cmdCancel.SetBounds(this.cmdExit.Left, 0, 0, 0, BoundsSpecified.X);
			string reportFormat = string.Empty;
			// An empty format builds the full six-item output list. The combo then keeps its old
			// index if it is in range and otherwise falls back to Screen, which raises
			// cmbOutputDestinations_SelectedIndexChanged.
			this.FillOutputDestinations(ref reportFormat);
			// Clears any default name that list selection handlers may have written while the form
			// was being built.
			this.txtOutputFilename.Text = "";
			this._currentReportPath = Globals.s_applicationMacroPathDefault;

			// Every standard report section (A to F) is switched on each time the form loads,
			// whatever was chosen before.
			Globals.s_quickAnalysisStandardOptions.SectionA = true;
			Globals.s_quickAnalysisStandardOptions.SectionB = true;
			Globals.s_quickAnalysisStandardOptions.SectionC = true;
			Globals.s_quickAnalysisStandardOptions.SectionD = true;
			Globals.s_quickAnalysisStandardOptions.SectionE = true;
			Globals.s_quickAnalysisStandardOptions.SectionF = true;
			// If the current year is Y, the valid range runs from 1 January of Y−40 to 31 December
			// of Y. DatePart simply returns the month 12 and the day 31.
			Globals.s_quickAnalysisStandardOptions.StartValidDate = new System.DateTime(System.DateTime.Now.Year - 40, 1, 1);
			Globals.s_quickAnalysisStandardOptions.EndValidDate = new System.DateTime(System.DateTime.Now.Year, DateAndTime.DatePart(DateInterval.Month, new System.DateTime(System.DateTime.Now.Year, 12, 1)), DateAndTime.DatePart(DateInterval.Day, new System.DateTime(System.DateTime.Now.Year, 12, 31)));

			// Must run before the field search below, because that search writes the cluster-alert
			// variables into Globals.Analysis and a later reset would clear them.
			modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
			this._localExportLabFieldNames = new string[1];
			this._localExportFieldTypes = new string[1];
			this._localExportFieldLengths = new int[1];
			this._localExportFieldDescriptions = new string[1];
			// The four one-slot arrays are passed by ref so the helper can size and fill them from
			// Globals.s_labDataFields.
			modDatabaseTools.PutDataFieldInfoInArrays(ref Globals.s_labDataFields, ref this._localExportLabFieldNames, ref this._localExportFieldTypes, ref this._localExportFieldLengths, ref this._localExportFieldDescriptions);
			// Index 0 of the field array is unused. The organism field becomes the cluster-alert
			// row variable and the specimen date becomes the column variable, and the loop stops
			// once both are found.
			int lastFieldIndex = Information.UBound(Globals.s_labDataFields, 1);
			for (int fieldIndex = 1; fieldIndex <= lastFieldIndex; fieldIndex++)
			{
				string fieldName = Globals.s_labDataFields[fieldIndex].dbName;

				// CompareString with false compares exactly, case included. Unlike the second
				// search below, this loop matches the field name as stored, without changing its
				// case.
				if (Operators.CompareString(fieldName, CommonFields.Microbiology.Organism, false) == 0)
				{
					Globals.Analysis.ClusterAlertsRowVariable1 = fieldIndex;
					// Only one row variable is used, so the second and third are cleared
					// explicitly.
					Globals.Analysis.ClusterAlertsRowVariable2 = 0;
					Globals.Analysis.ClusterAlertsRowVariable3 = 0;
				}
				else if (Operators.CompareString(fieldName, CommonFields.Specimen.SpecimenDate, false) == 0)
				{
					Globals.Analysis.ClusterAlertsColumnVariable = fieldIndex;
				}

				// Stops as soon as both the organism field and the specimen-date field have been
				// found. Later fields are not inspected.
				if (Globals.Analysis.ClusterAlertsColumnVariable > 0 && Globals.Analysis.ClusterAlertsRowVariable1 > 0)
					break;
			}

			// Zero means the field was not found. This second search compares the upper-invariant
			// field name.
			this._specimenDateFieldNumber = 0;
			this._dateDataEntryFieldNumber = 0;
			// The same field array is scanned again, starting from index 1.
			int lastIndex = Information.UBound(Globals.s_labDataFields, 1);
			for (int fieldIndex = 1; fieldIndex <= lastIndex; fieldIndex++)
			{
				string fieldName = Globals.s_labDataFields[fieldIndex].dbName.NullSafeUpperInvariant();
				if (Operators.CompareString(fieldName, CommonFields.Specimen.SpecimenDate, false) == 0)
				{
					this._specimenDateFieldNumber = fieldIndex;
				}
				else if (Operators.CompareString(fieldName, CommonFields.Hidden.DateOfDataEntry, false) == 0)
				{
					this._dateDataEntryFieldNumber = fieldIndex;
				}

				// Stops once both fields are found. A missing field leaves its number at 0.
				if (this._specimenDateFieldNumber > 0 && this._dateDataEntryFieldNumber > 0)
					break;
			}

			// These are static events raised from the worker thread. Each handler marshals to the
			// UI thread with BeginInvoke. They are removed in CancelThreadOnFormClose.
			modAnalysisRoutines.ReportSummaryProgressMessage += HandleSummaryProgressMessage;
			// The same handler is subscribed to two libraries, so progress text from either one
			// lands in the same label.
			EPI_DQ_ReportLibrary.ReportSummaryProgressMessage += HandleSummaryProgressMessage;

			modAnalysisRoutines.ReportProgress += AnalysisProgressEventHandler;
			// Row-count progress from both libraries goes to AnalysisProgressEventHandler.
			EPI_DQ_ReportLibrary.ReportProgress += AnalysisProgressEventHandler;

			modAnalysisRoutines.ReportSaTScanProgress += HandleSaTScanProgress;
			// The SaTScan date and completion events come only from modAnalysisRoutines. Both are
			// detached again in CancelThreadOnFormClose.
			modAnalysisRoutines.ReportCompletion += AnalysisCompletionEventHandler;

		}
		/// <summary>
		/// Validates the selections and the output file, then starts the background run. Any early
		/// return restores the controls through the finally block.
		/// </summary>
		private void cmdBeginAnalysis_Click(object eventSender, EventArgs eventArgs)
		{
			// Controls are disabled before any validation dialog appears, so the tabs and buttons
			// cannot change underneath the checks that follow.
			this.ToggleControls(false);
			bool analysisStarted = false;

			try
			{
				// Both cancellation flags are cleared so that a cancel confirmed during an earlier
				// run does not stop this one.
				Globals.s_userRequestedCancellation = false;
				Globals.CancelAnalysis = false;
				// A confirmation left over from an earlier run must not reach
				// GenerateAndPublishDataQualityReport.
				this._confirmedDataQualityOutputPath = null;

				this.AnalysisSummaryMessageLabel.Text = string.Empty;
				this.AnalysisInProgressLabel.Text = Resources.AnalysisInProgress;

				// Initialize a few things
				string theFirstExportFilePath = string.Empty;
				string theFirstExportFileName = string.Empty;

				this.QuickAnalysisOutputChoice = OutputModes.NotSet;
				// A fresh instance ensures that no AMASS flag, DHIS2 options or export path from
				// an earlier run carries over.
				this._quickAnalysisOutputFileInfo = new AnalysisExportFiles();

				this.ReportFilePath = string.Empty;
				this.ReportFileName = string.Empty;

				string theQuickReportOutputFormat = string.Empty;
				// Resetting to the "ERROR"/−1 value keeps RunAnalyses away from its EARS-Net
				// branch unless a special report type is set.
				this.ReportType = new StandardReportOutput.SpecialReportTypes.SpecialReportType("ERROR", -1);

				// Arrays here are used one-based with slot 0 unused, so an upper bound of 0 means
				// no data file has been chosen. FormLoadHandler starts the list as a one-slot
				// array, which lands here until the user picks files.
				if (Information.UBound(this._quickAnalysisFiles, 1) == 0)
				{
					// Moving focus to the Data files button points the user at the missing step
					// before the message appears.
					this.cmdSelectFiles.Focus();
					_ = Interaction.MsgBox(Resources.YouHaveNotEnteredAnyDataFilesToAnalyze, MsgBoxStyle.Exclamation, null);
					return;
				}

				theQuickReportOutputFormat = string.Empty;

				// The DHIS2 tab ignores the output combo box and always writes DHIS2 files.
				if (this.MainTabControl.SelectedTab == this.DHIS2_Tab)
				{
					// The DHIS2 export always writes files, so File mode is set with the DHIS2
					// format whatever the combo shows.
					this.QuickAnalysisOutputChoice = OutputModes.File;
					theQuickReportOutputFormat = DataFileFormats.DHIS2;
				}
				else
				{
					// The combo index is read as an OutputIndicies value. An index outside 0 to 5
					// leaves the output choice NotSet and the format empty.
					switch (this.OutputFileTypeComboBox.SelectedIndex)
					{
						// Screen output needs no file name, so the export path fields stay empty
						// for this run.
						case (int)OutputIndicies.Screen:
							this.QuickAnalysisOutputChoice = OutputModes.Screen;

							break;
						case (int)OutputIndicies.Excel:

							// Excel, Access and SQLite only set the mode and format here, with no
							// report-specific checks.
							this.QuickAnalysisOutputChoice = OutputModes.File;
							theQuickReportOutputFormat = DataFileFormats.Excel;

							break;
						case (int)OutputIndicies.Access:

							this.QuickAnalysisOutputChoice = OutputModes.File;
							theQuickReportOutputFormat = DataFileFormats.Access;

							break;
						case (int)OutputIndicies.Word:

							this.QuickAnalysisOutputChoice = OutputModes.File;
							theQuickReportOutputFormat = DataFileFormats.Word;

							// Word output is accepted only from the Word/PDF tab and only for
							// reports in WordReports, which excludes AMASS.
							if (this.MainTabControl.SelectedTab != this.WordAndPdfReportsTab
							|| this.WordReportsListView.SelectedItems.Count is 0
							|| !this.WordReports.Contains(this.WordReportsListView.SelectedItems[0].Index))
							{
								// Returning here passes through the finally block, which
								// re-enables the controls.
								_ = MessageBox.Show(Resources.PleaseChooseAnotherOutputFileType, Resources.MicrosoftWord, MessageBoxButtons.OK);
								return;
							}

							// The antibiogram Word report is exempt from this check. Every other
							// Word report needs a compatible Word installation.
							if (this.WordReportsListView.SelectedItems[0].Index != (int)WordAndPdfReportIndicies.AntibiogramReport && !WordLibrary.CompatibleMicrosoftWordAvailable)
							{
								// The run stops before any report work starts when the required
								// Word installation is missing.
								_ = MessageBox.Show(Resources.MicrosoftWordMustBeInstalledOnThisComputerInOrderToUseWordFeatures);
								return;
							}

							break;

						case (int)OutputIndicies.PDF:
							// PDF is the one format that needs an external tool, so the AMASS
							// checks below run before the worker starts.
							this.QuickAnalysisOutputChoice = OutputModes.File;
							theQuickReportOutputFormat = DataFileFormats.PDF;

							// PDF output is accepted only for the AMASS report on the Word/PDF
							// tab.
							if (this.MainTabControl.SelectedTab != this.WordAndPdfReportsTab
							|| this.WordReportsListView.SelectedItems.Count is 0
							|| this.WordReportsListView.SelectedItems[0].Index != (int)WordAndPdfReportIndicies.AmassReport)
							{
								_ = MessageBox.Show(Resources.PleaseChooseAnotherOutputFileType, DataFileFormats.PDF, MessageBoxButtons.OK);
								return;
							}
							// AMASS 3.1 is auto-detected only when no path is saved and exactly
							// one batch file exists under the default install folder. Its
							// directory is stored with a trailing separator, and the older AMASS
							// path settings are cleared so they no longer trigger the update
							// notice.
							if (string.IsNullOrWhiteSpace(Properties.Settings.Default.AMASS_3_1_Path) && Directory.Exists(AMASS.DefaultAMASS_3_1_Path))
							{
								// The search covers every subfolder of the default AMASS folder.
								// Count() walks the whole tree before the test.
								var possibleBatchFilePaths = Directory.EnumerateFiles(AMASS.DefaultAMASS_3_1_Path, AMASS.AMASS_BatchFileName, SearchOption.AllDirectories);
								// Zero or several matches leave the setting empty, and the check
								// below then shows the About form so the user can set the path.
								if (possibleBatchFilePaths.Count() is 1)
								{
									var possibleBatchFileDirectory = Path.GetDirectoryName(possibleBatchFilePaths.ElementAtOrDefault(0));
									// The stored path must end with a separator, as the other
									// folder paths here do. The separator is added only when it is
									// missing.
									if (!possibleBatchFileDirectory.EndsWith((Conversions.ToString(Path.DirectorySeparatorChar))))
									{
										possibleBatchFileDirectory += Conversions.ToString(Path.DirectorySeparatorChar);
									}
									Properties.Settings.Default.AMASS_3_1_Path = possibleBatchFileDirectory;
									Properties.Settings.Default.AMASS3_Path = string.Empty;
									Properties.Settings.Default.AMASS_Path = string.Empty;
									Properties.Settings.Default.Save();
								}
							}
							// If the path is still missing, users with an older AMASS setting are
							// told an update is needed. The About form is then shown, and the run
							// goes ahead only if a valid path exists after that form closes.
							if (string.IsNullOrWhiteSpace(Properties.Settings.Default.AMASS_3_1_Path) || !Directory.Exists(Properties.Settings.Default.AMASS_3_1_Path))
							{
								if (!string.IsNullOrEmpty(Properties.Settings.Default.AMASS_Path) || !string.IsNullOrEmpty(Properties.Settings.Default.AMASS3_Path))
								{
									_ = MessageBox.Show(Resources.AnUpdateIsRequiredToContinueUsingAMASS);
								}

								// The About form is shown whatever the earlier outcome, and the
								// saved setting is checked again only after it closes.
								using (AMASS_AboutForm amassAboutForm = new())
								{
									_ = FormHelper.ShowModalChild(this, amassAboutForm, false, FormStartPosition.CenterParent);
								}

								if (string.IsNullOrWhiteSpace(Properties.Settings.Default.AMASS_3_1_Path) || !Directory.Exists(Properties.Settings.Default.AMASS_3_1_Path))
								{
									return;
								}
							}
							// Tells the downstream export code that this run is an AMASS export.
							this._quickAnalysisOutputFileInfo.AMASS_Export = true;
							break;
						case (int)OutputIndicies.SQLite:
							this.QuickAnalysisOutputChoice = OutputModes.File;
							theQuickReportOutputFormat = DataFileFormats.SQLite;
							break;
					}
				}

				// Each tab branch turns the selected item's FileInfo tag into a folder with a
				// trailing separator plus a name. For example, a tag for C:\R\1. X.rpt gives
				// "C:\R\" and "1. X.rpt".
				if (this.MainTabControl.SelectedTab == this.ExcelAndScreenReportsTab)
				{
					if (this.ExcelAndScreenListView.SelectedItems.Count > 0)
					{
						// The Tag set by InitializeStandardReportLists or PopulateReportsList is
						// always a FileInfo, so this cast holds for every list item.
						FileInfo selectedReportFileInfo = ((FileInfo)this.ExcelAndScreenListView.SelectedItems[0].Tag);
						this.ReportFilePath = selectedReportFileInfo.DirectoryName + Conversions.ToString(Path.DirectorySeparatorChar);
						this.ReportFileName = selectedReportFileInfo.Name;
					}
					else
					{
						// No report chosen on the current tab. The run stops and the finally block
						// re-enables the controls.
						_ = MessageBox.Show(Resources.YouHaveNotEnteredAnAnalysisToPerform);
						return;
					}
				}
				else if (this.MainTabControl.SelectedTab == this.WordAndPdfReportsTab)
				{
					if (this.WordReportsListView.SelectedItems.Count > 0)
					{
						FileInfo selectedReportFileInfo = ((FileInfo)this.WordReportsListView.SelectedItems[0].Tag);
						this.ReportFilePath = selectedReportFileInfo.DirectoryName + Conversions.ToString(Path.DirectorySeparatorChar);
						this.ReportFileName = selectedReportFileInfo.Name;
					}
					else
					{
						_ = MessageBox.Show(Resources.YouHaveNotEnteredAnAnalysisToPerform);
						return;
					}
				}
				else if (this.MainTabControl.SelectedTab == this.UserDefinedReportsTab)
				{
					if (this.UserDefinedReportsListView.SelectedItems.Count > 0)
					{
						FileInfo selectedReportFileInfo = ((FileInfo)this.UserDefinedReportsListView.SelectedItems[0].Tag);
						this.ReportFilePath = selectedReportFileInfo.DirectoryName + Conversions.ToString(Path.DirectorySeparatorChar);
						this.ReportFileName = selectedReportFileInfo.Name;

					}
					else
					{
						_ = MessageBox.Show(Resources.YouHaveNotEnteredAnAnalysisToPerform);
						return;
					}
				}
				else if (this.MainTabControl.SelectedTab == this.DHIS2_Tab)
				{
					if (this.DHIS2_ListView.SelectedItems.Count > 0)
					{
						// DHIS2 items also carry FileInfo tags, set by PopulateReportsList in the
						// constructor.
						FileInfo selectedReportFileInfo = ((FileInfo)this.DHIS2_ListView.SelectedItems[0].Tag);
						this.ReportFilePath = selectedReportFileInfo.DirectoryName + Conversions.ToString(Path.DirectorySeparatorChar);
						this.ReportFileName = selectedReportFileInfo.Name;

						// Capture the extra input parameters from the user.
						TorroTec.DHIS2.Options.Initailize(ref _quickAnalysisOutputFileInfo.DHIS2_Options);
						// Default names come from the report file name without its extension. For
						// example, "X.rpt" gives "X - <Data>.csv" and "X - <Metadata>.json", with
						// the bracketed words translated.
						string selectedReportPrefix = Path.GetFileNameWithoutExtension(ReportFileName);
						// The DHIS2 options were just re-initialised, so these default names are
						// set fresh on every run.
						_quickAnalysisOutputFileInfo.DHIS2_Options.OutputFileName1 = $"{selectedReportPrefix} - {Resources.Data}.csv";
						_quickAnalysisOutputFileInfo.DHIS2_Options.MetadataFileName = $"{selectedReportPrefix} - {Resources.Metadata}.json";
						using DHIS2AdditionalInputDialog dialog = new(_quickAnalysisOutputFileInfo.DHIS2_Options, 1, Globals.s_applicationOutputPathCurrent, "", "", "", Properties.Settings.Default.DHIS2_ParentUID, Properties.Settings.Default.DHIS2_ParentLevel);
						// Cancelling the DHIS2 dialog aborts the run. On OK, the parent org unit
						// ID and level are saved as defaults for next time.
						if (FormHelper.ShowModalChild(this, dialog, false, FormStartPosition.CenterParent) is DialogResult.OK)
						{
							// Options are copied back only on OK, and only then is the parent org
							// unit saved for the next dialog.
							dialog.RetrieveFormOptions(ref _quickAnalysisOutputFileInfo.DHIS2_Options);
							Properties.Settings.Default.DHIS2_ParentUID = _quickAnalysisOutputFileInfo.DHIS2_Options.ParentOrgUnitID;
							Properties.Settings.Default.DHIS2_ParentLevel = _quickAnalysisOutputFileInfo.DHIS2_Options.ParentOrgUnitLevel;
							Properties.Settings.Default.Save();
						}
						else return;
					}
					else
					{
						_ = MessageBox.Show(Resources.YouHaveNotEnteredAnAnalysisToPerform);
						return;
					}
				}

				// Both names are cleared again so Screen runs keep empty export fields.
				theFirstExportFilePath = string.Empty;
				theFirstExportFileName = string.Empty;

				// Store user input, i.e, file path or query string, in Analysis Structure for the quick analysis via macro
				if (this.QuickAnalysisOutputChoice == OutputModes.File)
				{
					// Splits the text box into a folder and a file name. The current output folder
					// is passed along as well.
					modDatabaseTools.ExtractFileNamePath(this.txtOutputFilename.Text, ref theFirstExportFilePath, ref theFirstExportFileName, Globals.s_applicationOutputPathCurrent);
					_quickAnalysisOutputFileInfo.OutputFileFormat = theQuickReportOutputFormat;
					_quickAnalysisOutputFileInfo.FirstExportFilePath = theFirstExportFilePath;
					_quickAnalysisOutputFileInfo.FirstExportFileName = theFirstExportFileName;
					// Quick analysis writes to one file, so the second export target is always
					// left empty.
					_quickAnalysisOutputFileInfo.SecondExportFileName = string.Empty;
					_quickAnalysisOutputFileInfo.SecondExportFilePath = string.Empty;

					// Confirm replacement if the file exists
					bool fileExists = false;
					// Only the return value of FileExists decides whether a replacement prompt is
					// needed. The ref flag is not read afterwards.
					if (modDatabaseTools.FileExists(_quickAnalysisOutputFileInfo.FirstExportFilePath, _quickAnalysisOutputFileInfo.FirstExportFileName, true, ref fileExists))
					{
						// The Data Quality report in Word only asks for confirmation. The
						// confirmed full path is kept and passed to
						// GenerateAndPublishDataQualityReport. Every other file output goes
						// through ReplaceFile, and a false result from either call aborts the run.
						if (this.ReportFilePath + this.ReportFileName == DataQualityReportFileName && theQuickReportOutputFormat == DataFileFormats.Word)
						{
							if(!FileHelper.ConfirmReplace(_quickAnalysisOutputFileInfo.FirstExportFilePath, _quickAnalysisOutputFileInfo.FirstExportFileName))
							{
								return;
							}
							// The full path is kept exactly as the user confirmed it, so the Data
							// Quality generator can replace that file without asking again.
							_confirmedDataQualityOutputPath = Path.GetFullPath(Path.Combine(_quickAnalysisOutputFileInfo.FirstExportFilePath, _quickAnalysisOutputFileInfo.FirstExportFileName));
						}
						else if (!FileHelper.ReplaceFile(_quickAnalysisOutputFileInfo.FirstExportFilePath, _quickAnalysisOutputFileInfo.FirstExportFileName, true))
						{
							return;
						}
					}
				}

				Globals.CancelAnalysis = false;
				// The SaTScan cluster count is reset so that counts from an earlier run are not
				// added to this one.
				Globals.s_saTScanClusterCount = 0;
				Globals.s_quickAnalysisRunning = true;

				// A new worker is created for each run. WorkerThreadCompleted detaches both
				// handlers and disposes it, so handlers never pile up across runs.
				_workerThread = new BackgroundWorker();
				_workerThread.DoWork += RunAnalyses;
				_workerThread.RunWorkerCompleted += WorkerThreadCompleted;
				// The formatting and UI cultures are passed as the worker argument and applied to the worker
				// thread, so translated resources and number and date formats match the form.
				_workerThread.RunWorkerAsync(new[] { Application.CurrentCulture, System.Globalization.CultureInfo.CurrentUICulture });

				// This is set only after the worker has started. Every earlier return (validation
				// failure, cancelled dialog, declined overwrite) goes through the finally block,
				// which re-enables the controls. Once the worker is running, WorkerThreadCompleted
				// re-enables them instead.
				analysisStarted = true;
			}
			finally
			{
				// Toggle buttons and indicators back to state before the Analysis
				if (!analysisStarted)
					this.ToggleControls(true);
			}
		}
		/// <summary>
		/// Runs on the BackgroundWorker thread. It filters the input if needed, dispatches the
		/// selected report, and always resets and restores the global analysis state.
		/// </summary>
		private void RunAnalyses(object s, DoWorkEventArgs e)
		{

			// A separate copy of the user's list, taken before anything is replaced, is what every
			// exit path restores from.
			FileNameInfo[] theFileList = _quickAnalysisFiles.ToArray();

			// The globals are held here so the finally block can put them back after
			// InitializeAnalysis resets them. Without this, the user's organism, isolate and
			// one-per-patient restrictions would be lost after every run.
			_localAnalysis = Globals.Analysis;
			_localAnalysisOptions = Globals.s_analysisOptions;
			// ToArray makes new arrays, so later reassignment of the global arrays or their slots
			// during the run cannot change the held copies.
			_localAnalysisOrganisms = Globals.s_analysisOrganisms.ToArray();
			_localCriteria = Globals.s_criteria.ToArray();
			_localDrugCriteria = Globals.s_drugCriteria.ToArray();
			_localDrugCriteriaAbridged = Globals.s_drugCriteriaAbridged.ToArray();


			try
			{

				// Index 0 is the formatting culture and index 1 the UI culture, in the order
				// cmdBeginAnalysis_Click packed them.
				var argCultures = (System.Globalization.CultureInfo[])e.Argument;
				System.Threading.Thread.CurrentThread.CurrentCulture = argCultures[0];
				System.Threading.Thread.CurrentThread.CurrentUICulture = argCultures[1];

				// A cancel that lands before any work starts still goes through the finally block,
				// so the globals are restored.
				if (Globals.CancelAnalysis) return;

				// Leftover temporary files from earlier runs are removed before a new one is
				// registered.
				FileHelper.CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath, false, string.Empty);

				// A GUID name cannot clash with a temporary file from another run.
				string temporaryFileName = $"{Guid.NewGuid()}.sqlite";

				// File restrictions
				if (this._localAnalysisOptions.EpisodeIntervalUse || this._localAnalysisOrganisms.Length > 1 || this._localCriteria.Length > 1 || this._localDrugCriteria.Length > 1 || this._localDrugCriteriaAbridged.Length > 1)
				{
					// Runs when an episode interval is used or any restriction array holds more
					// than its unused slot 0. For example, choosing one organism makes that
					// array's length 2, which triggers filtering. The file is registered so a
					// later clean-up removes it.
					FileHelper.AddTempFile(temporaryFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);
					// create first filtered file
					QuickAnalysisFiltering.FilterDataFiles(this._quickAnalysisFiles, Globals.TemporaryFilesPath, temporaryFileName);
					// see if we cancelled
					if (Globals.CancelAnalysis)
					{
						// On cancellation the user's file list is restored before returning.
						this._quickAnalysisFiles = theFileList.ToArray();
						// Restoring the list here as well as in the finally block leaves it intact
						// even if the filter reset it.
						return;
					}
					if (File.Exists(Globals.TemporaryFilesPath + temporaryFileName))
					{
						// The filtered temporary file replaces the whole file list as a single
						// entry at index 1. The finally block restores the user's list from
						// theFileList.
						this._quickAnalysisFiles = new FileNameInfo[2];
						// Slot 0 stays empty, keeping the one-based convention that the report
						// code reads from.
						this._quickAnalysisFiles[1] = new FileNameInfo(Globals.TemporaryFilesPath + temporaryFileName);
					}
					else
					{
						// An absent filtered file means no rows passed the restrictions.
						_ = MessageBox.Show(Resources.TheAnalysisProducedNoResults, Resources.DataFilter, MessageBoxButtons.OK);
						// The user's list is restored before the finally block runs, and that
						// block restores it again.
						this._quickAnalysisFiles = theFileList.ToArray();
						return;
					}
				}

				// Initialize all analysis variables
				modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

				// EARS-Net reports are handled here only for screen output. Any other output
				// choice leaves this block and goes straight to the finally.
				if (this.ReportType.ReportName == StandardReportOutput.SpecialReportTypes.EARSNet.ReportName)
				{

					if (this.QuickAnalysisOutputChoice == OutputModes.Screen)
					{

						using StandardReportOutput outputForm = new(this.ReportType);
						// ScanEARS_NetDataFile takes the parent form by ref, so a local copy of
						// this is passed.
						Form? parentFormRef = this;
						// Uses entry 1 of the one-based list, which is the filtered file when
						// filtering ran.
						string dataFilePath = this._quickAnalysisFiles[1].FilePath;
						string dataFileName = this._quickAnalysisFiles[1].FileName;
						OutputModes theQuickReportOutputChoice = this.QuickAnalysisOutputChoice;
						// All eight EARS-Net options are fixed to true for quick analysis. There
						// is no control on this form to change them.
						bool reportReferenceSyndromes = true;
						bool filterOutYear1 = true;
						bool filterOutYear2 = true;
						bool excludeNegativePooledSpecimens = true;
						bool fixSerotypes = true;
						bool excludePortsFromAbx = true;
						bool useCOHRD_DateRules = true;
						bool splitHepE = true;
						modScanData.ScanEARS_NetDataFile(ref parentFormRef, outputForm, ref dataFilePath, ref dataFileName, ref theQuickReportOutputChoice, ref this._quickAnalysisOutputFileInfo.FirstExportFilePath, ref this._quickAnalysisOutputFileInfo.FirstExportFileName, ref reportReferenceSyndromes, ref filterOutYear1, ref filterOutYear2, ref excludeNegativePooledSpecimens, ref fixSerotypes, ref excludePortsFromAbx, ref useCOHRD_DateRules, ref splitHepE);
						// The scan can change the output choice through ref, so the new value is
						// written back.
						this.QuickAnalysisOutputChoice = theQuickReportOutputChoice;

						// The results form appears only if the scan finished without cancellation.
						// The using statement disposes it when the branch returns.
						if (!Globals.CancelAnalysis)
						{
							_ = FormHelper.ShowModalChild(this, outputForm, false, FormStartPosition.CenterParent);
						}
						return;
					}
				}
				else
				{
					// Standard Word reports are matched by exact full path against the template
					// paths built in the property initialisers. ReportFilePath ends with a
					// directory separator so that path + name has the same shape. A non-Word
					// format for these reports falls through to the macro-driven
					// QuickAnalysisReport below.
					if (this.ReportFilePath + this.ReportFileName == this.EpidemiologyReportFileName)
					{
						// Only Word output goes to the dedicated generator. Any other format
						// leaves this if and reaches the macro-driven path below.
						if (this._quickAnalysisOutputFileInfo.OutputFileFormat == DataFileFormats.Word)
						{
							// The epidemiology report receives all four antibiogram settings from
							// the Options dialog.
							EPI_DQ_ReportLibrary.EpidemiologyReport.GenerateEpidemiologyReport(this._quickAnalysisOutputFileInfo, this._quickAnalysisFiles, this.ReportFilePath, this.ReportFileName, this._antibiogramMinimumNumberOfIsolates, this._antibiogramMinimumPercentageOfIsolates, this._antibiogramUseNonResistantStatistics, this._antibiogramUseIntrinsicResistanceRules);
							return;
						}
					}
					else if (this.ReportFilePath + this.ReportFileName == this.DataQualityReportFileName)
					{
						if (this._quickAnalysisOutputFileInfo.OutputFileFormat == DataFileFormats.Word)
						{
							// The confirmed path is null when no file existed or when this was not
							// a Data Quality Word run.
							EPI_DQ_ReportLibrary.GenerateAndPublishDataQualityReport(this._quickAnalysisOutputFileInfo, this._quickAnalysisFiles, this.ReportFilePath, this.ReportFileName, this._confirmedDataQualityOutputPath);
							return;
						}
					}
					else if (this.ReportFilePath + this.ReportFileName == this.AntibiogramWordReportFileName)
					{
						if (this._quickAnalysisOutputFileInfo.OutputFileFormat == DataFileFormats.Word)
						{
							// Like the epidemiology report, the antibiogram Word report receives
							// all four Options values.
							EPI_DQ_ReportLibrary.AntibiogramWord.GenerateAntibiogramReport(this._quickAnalysisOutputFileInfo, this._quickAnalysisFiles, this.ReportFilePath, this.ReportFileName, this._antibiogramMinimumNumberOfIsolates, this._antibiogramMinimumPercentageOfIsolates, this._antibiogramUseNonResistantStatistics, this._antibiogramUseIntrinsicResistanceRules);
							return;
						}
					}
					else if (this.ReportFilePath + this.ReportFileName == this.QUARIVAN_ReportFileName)
					{
						if (this._quickAnalysisOutputFileInfo.OutputFileFormat == DataFileFormats.Word)
						{
							// The QUARIVAN generator receives no antibiogram settings.
							EPI_DQ_ReportLibrary.QUARIVAN_EpidemiologyReport.GenerateEpidemiologyReport(this._quickAnalysisOutputFileInfo, this._quickAnalysisFiles, this.ReportFilePath, this.ReportFileName);
							return;
						}
					}

					else if (this.ReportFilePath + this.ReportFileName == this.PNG_ReportFileName)
					{
						if (this._quickAnalysisOutputFileInfo.OutputFileFormat == DataFileFormats.Word)
						{
							// The report stored in PNG_ReportFileName is built by the MIMETIA
							// generator.
							EPI_DQ_ReportLibrary.MIMETIA_EpidemiologyReport.GenerateEpidemiologyReport(this._quickAnalysisOutputFileInfo, this._quickAnalysisFiles, this.ReportFilePath, this.ReportFileName);
							return;
						}
					}
					else if (this.ReportFilePath + this.ReportFileName == this.CYRETIX_ReportFileName)
					{
						if (this._quickAnalysisOutputFileInfo.OutputFileFormat == DataFileFormats.Word)
						{
							// The CYRETIX generator likewise receives no antibiogram settings.
							EPI_DQ_ReportLibrary.CYRETIX_EpidemiologyReport.GenerateEpidemiologyReport(this._quickAnalysisOutputFileInfo, this._quickAnalysisFiles, this.ReportFilePath, this.ReportFileName);
							return;
						}
					}

					// False unless the Excel antibiogram swap below runs. The finally block writes
					// it back only in that same case.
					bool revertIntrinsicResistance = false;
					// The antibiogram Excel report temporarily swaps the global
					// intrinsic-resistance setting for the value chosen under Options. The
					// previous value is held in revertIntrinsicResistance for the finally block
					// below.
					if (this.ReportFilePath + this.ReportFileName == this.AntibiogramExcelReportFileNameAndPath)
					{
						// The swap happens only when dynamic breakpoints are on and an engine
						// configuration exists. Otherwise the global setting is left alone.
						if (Globals.Laboratory.UseDynamicBreakpoints && Globals.Laboratory.AMR_EngineConfig != null)
						{
							revertIntrinsicResistance = Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules;
							Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = this._antibiogramUseIntrinsicResistanceRules;
						}
					}

					try
					{
						OutputModes theQuickReportOutputChoice = this.QuickAnalysisOutputChoice;
						// The height of "W" in the default font is passed as the character height
						// for report layout.
						int charHeight = modMiscellaneous.TextHeight("W", System.Windows.Forms.Control.DefaultFont);
						// A new one-slot criteria array, so no criteria are passed in through this
						// argument.
						Criteria[] tempCriteria = new Criteria[1];
						// Properties cannot be passed by ref, so the path and name go through
						// locals and are copied back after the call.
						string localReportFilePath = this.ReportFilePath;
						string localReportFileName = this.ReportFileName;
						// Only three antibiogram settings reach the macro-driven report. The
						// intrinsic-resistance choice acts through the global swap above.
						modAnalysisRoutines.QuickAnalysis.QuickAnalysisReport(ref theQuickReportOutputChoice, ref this._quickAnalysisOutputFileInfo, ref charHeight, ref this._quickAnalysisFiles, ref tempCriteria, ref localReportFilePath, ref localReportFileName, this._antibiogramMinimumNumberOfIsolates, this._antibiogramMinimumPercentageOfIsolates, this._antibiogramUseNonResistantStatistics);

						// The report call can change the output choice, path and name, so all
						// three are written back.
						this.QuickAnalysisOutputChoice = theQuickReportOutputChoice;
						this.ReportFilePath = localReportFilePath;
						this.ReportFileName = localReportFileName;
					}
					finally
					{
						// The setting is restored in finally so it is reverted even if
						// QuickAnalysisReport throws. The check uses the report path and name as
						// they stand after the call.
						if (this.ReportFilePath + this.ReportFileName == this.AntibiogramExcelReportFileNameAndPath)
						{
							if (Globals.Laboratory.UseDynamicBreakpoints && Globals.Laboratory.AMR_EngineConfig != null)
							{
								Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = revertIntrinsicResistance;
							}
						}
					}
				}

			}
			finally
			{
				// Order matters: the globals are reset first, and only then are the held values
				// written back. Writing them back first would let the reset wipe them out.
				modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

				// Reset anything we changed during the run:
				this._quickAnalysisFiles = theFileList.ToArray();

				// Each held array is copied again, so the form's held copies and the globals stay
				// independent for the next run.
				Globals.Analysis = this._localAnalysis;
				Globals.s_analysisOptions = this._localAnalysisOptions;
				Globals.s_analysisOrganisms = this._localAnalysisOrganisms.ToArray();
				Globals.s_criteria = this._localCriteria.ToArray();
				Globals.s_drugCriteria = this._localDrugCriteria.ToArray();
				Globals.s_drugCriteriaAbridged = this._localDrugCriteriaAbridged.ToArray();
			}
		}

		private void HandleSummaryProgressMessage(string summaryProgressMessage)
		{
			// The check skips BeginInvoke once the form has been disposed, because the event can
			// still arrive from the worker after the form closes.
			if(this.IsDisposed is false)
			{
				// BeginInvoke queues the label update on the UI thread, because this handler is
				// raised from the worker thread.
				this.BeginInvoke(new Action(() => { this.AnalysisSummaryMessageLabel.Text = summaryProgressMessage; }));
			}
		}
		/// <summary>
		/// Called from the worker. The text is built inside the queued delegate, so only the UI
		/// thread reads the format strings and resources.
		/// </summary>
		private void AnalysisProgressEventHandler(bool analyzingData, string progressMessage, long rowCount)
		{
			this.BeginInvoke(new Action(() =>
			{
				string progressText;
				// Three cases apply while analysing: no count gives the message alone, a count
				// with no message uses the short format, and a count with a message uses the long
				// format.
				if (analyzingData)
				{
					// A negative rowCount means no count is available, so only a message is shown.
					if (rowCount < 0L)
					{
						if (string.IsNullOrWhiteSpace(progressMessage))
						{
							// With no count and no message, the generic in-progress text is shown.
							progressText = Resources.AnalysisInProgress;
						}
						else
						{
							progressText = progressMessage;
						}
					}
					else if (string.IsNullOrWhiteSpace(progressMessage))
					{
						// "#,###" prints the count with group separators, so 12345 shows as
						// "12,345" in an English culture. A count of 0 prints as an empty string.
						progressText = string.Format(NoMessageFormatString, Resources.AnalysisInProgress, Resources.NumberOfRecords, rowCount);
					}
					else
					{
						// For example, message M and 2500 rows give "<in progress> - M
						// <records> = 2,500".
						progressText = string.Format(MessageFormatString, Resources.AnalysisInProgress, progressMessage, Resources.NumberOfRecords, rowCount);
					}
				}
				else
				{
					// While a file is being read, the message and count are always shown, even
					// when the message is empty.
					progressText = string.Format(MessageFormatString, Resources.ReadingFile, progressMessage, Resources.NumberOfRecords, rowCount);
				}

				this.AnalysisInProgressLabel.Text = progressText;

			}));
		}
		private void HandleSaTScanProgress(System.DateTime currentDate)
		{
			this.BeginInvoke(new Action(() =>
			{

				// The date is written with the "d-MMM-yyyy" pattern: the day without a leading
				// zero, an abbreviated month and a four-digit year.
				this.AnalysisSummaryMessageLabel.Text = $"{Resources.AnalysisDate}: {currentDate.ToInvarientString("d-MMM-yyyy")}";
			}));
		}
		private void AnalysisCompletionEventHandler(bool analyzingData, long total)
		{
			if (this.IsDisposed is false)
			{
				this.BeginInvoke(new Action(() =>
				{
					// The same event covers two phases. It reports a finished analysis when
					// analyzingData is true and a read file otherwise.
					string strTemp = analyzingData
						? Resources.AnalysisFinished
						: Resources.ReadingFile;

					// Uses the short format. A total of 0 prints as an empty number because of
					// "#,###".
					this.AnalysisInProgressLabel.Text = string.Format(NoMessageFormatString, strTemp, Resources.Total, total);
				}));
			}
		}
		/// <summary>
		/// This runs on the UI thread, because the worker was started from it. The handlers are
		/// detached and the worker disposed before anything else, so a later run starts with a
		/// fresh worker and no leftover subscriptions.
		/// </summary>
		private void WorkerThreadCompleted(object s, RunWorkerCompletedEventArgs e)
		{
			if (this._workerThread != null)
			{
				this._workerThread.DoWork -= RunAnalyses;
				this._workerThread.RunWorkerCompleted -= WorkerThreadCompleted;
				this._workerThread.Dispose();
				this._workerThread = null;
			}
			if (this.IsDisposed is false)
			{
				// e.Error is set when RunAnalyses throws. The exception is passed to the shared
				// handler under this method and module name.
				if (e.Error != null)
				{
					bool temp = false;
					modMiscellaneous.SystemErrorHandler(e.Error, nameof(this.WorkerThreadCompleted), QuickAnalysisSelection.ModuleName, false, ref temp, false);
				}
				// Controls are re-enabled through BeginInvoke, after any error dialog raised above
				// has been handled.
				this.BeginInvoke(new Action(() =>
				{
					// This flag comes from the analysis code, not from e.Error, so a run that did
					// not throw can still report a display error.
					if (Globals.s_errorEncounteredDuringAnalysis)
					{
						_ = MessageBox.Show(Resources.ThereWasAnErrorInDisplayingTheResults);
					}
					// This is the only place controls come back after a started run, matching the
					// analysisStarted check in cmdBeginAnalysis_Click.
					this.ToggleControls(true);
				}));
			}
		}
		/// <summary>
		/// Closing while a run is busy asks first, and declining keeps the form open. The
		/// static-event unsubscriptions must pair with the subscriptions in FormLoadHandler;
		/// otherwise the library events keep this form alive and fire into it after it is disposed.
		/// </summary>
		private void CancelThreadOnFormClose(object s, System.ComponentModel.CancelEventArgs e)
		{
			if (_workerThread != null && _workerThread.IsBusy && !Globals.CancelAnalysis
			&& !this.AskCancel())
			{
				// Setting e.Cancel keeps the form open, and the early return leaves the event
				// subscriptions in place for the run that is still going.
				e.Cancel = true;
				return;
			}

			// The six removals mirror the six subscriptions in FormLoadHandler one for one.
			modAnalysisRoutines.ReportSummaryProgressMessage -= HandleSummaryProgressMessage;
			EPI_DQ_ReportLibrary.ReportSummaryProgressMessage -= HandleSummaryProgressMessage;
			modAnalysisRoutines.ReportProgress -= AnalysisProgressEventHandler;
			EPI_DQ_ReportLibrary.ReportProgress -= AnalysisProgressEventHandler;
			modAnalysisRoutines.ReportSaTScanProgress -= HandleSaTScanProgress;
			modAnalysisRoutines.ReportCompletion -= AnalysisCompletionEventHandler;

			// The main form refreshes its menus only if it is open. FirstOrDefault returns null
			// otherwise, and the ?. skips the call.
			Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault()?.SetMenuVisibility();

			// Clears the shared section marker so other parts of the application no longer see
			// quick analysis as active.
			Globals.s_calnevioSection = string.Empty;
		}
		private void BrowseForReportDirectory(object s, EventArgs e)
		{
			try
			{
				// The wait cursor covers the folder dialog. The finally block puts the arrow back
				// even if the dialog throws.
				Cursor = Cursors.WaitCursor;

				using SelectFolderDialog folderDialog = new(this._currentReportPath, "", true);
				if (FormHelper.ShowModalChild(this, folderDialog, false, FormStartPosition.CenterParent) is DialogResult.OK)
				{
					this._currentReportPath = folderDialog.SelectedPath;
					string reportFileName = string.Empty;
					// An empty file name means no match, so the first report in the new folder is
					// selected.
					this.PopulateReportsList(this.UserDefinedReportsListView, this.UserDefinedCurrentReportPathLabel, ref this._currentReportPath, ref reportFileName);
				}
			}
			finally
			{
				Cursor = Cursors.Arrow;
			}
		}

		private void cmbOutputDestinations_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			// On the two standard tabs the chosen output is checked against the allowed set for
			// the selected report. With no report selected, nothing is checked.
			if (this.MainTabControl.SelectedTab == this.ExcelAndScreenReportsTab)
			{
				int selectedReport = -1;
				if (this.ExcelAndScreenListView.SelectedItems.Count > 0)
				{
					selectedReport = this.ExcelAndScreenListView.SelectedItems[0].Index;
					// Read after the report index, and the dictionary lookup below uses both.
					int selectedOutputType = this.OutputFileTypeComboBox.SelectedIndex;
					// This lookup uses the list position as the key. The standard Excel list must
					// therefore hold its reports in ExcelAndScreenReportIndicies order, and a
					// position with no key throws KeyNotFoundException.
					if (!this.ExcelAndScreenOutputTypes[selectedReport].Contains(selectedOutputType))
					{
						if (selectedOutputType is (int)OutputIndicies.PDF)
						{
							// The messages are only hints. The combo is reset below whatever type
							// was refused.
							_ = MessageBox.Show(Resources.TheOutputFormatPdfIsOnlyValidWithTheAmassReport);
						}
						else if (selectedOutputType is (int)OutputIndicies.Word)
						{
							_ = MessageBox.Show(Resources.MicrosoftWordIsNotAValidOutputChoiceForTheSelectedReport);
						}
						// First() takes the first element of the allowed set. The sets are only
						// filled in the constructor. Assigning SelectedIndex raises this handler
						// again, and that nested call updates the file-name controls, so this call
						// returns straight away.
						this.OutputFileTypeComboBox.SelectedIndex = this.ExcelAndScreenOutputTypes[selectedReport].First();
						// Returning avoids updating the file-name controls a second time, because
						// the nested handler call has already done it.
						return;
					}
				}
			}
			else if (this.MainTabControl.SelectedTab == this.WordAndPdfReportsTab)
			{
				int selectedReport = -1;
				if (this.WordReportsListView.SelectedItems.Count > 0)
				{
					selectedReport = this.WordReportsListView.SelectedItems[0].Index;
					int selectedOutputType = this.OutputFileTypeComboBox.SelectedIndex;
					// Word/PDF list positions key this dictionary the same way, so a position
					// beyond AmassReport's range would throw here too.
					if (!this.WordAndPdfOutputTypes[selectedReport].Contains(selectedOutputType))
					{
						if (selectedOutputType is (int)OutputIndicies.PDF)
						{
							_ = MessageBox.Show(Resources.TheOutputFormatPdfIsOnlyValidWithTheAmassReport);
						}
						else if (selectedOutputType is (int)OutputIndicies.Word)
						{
							_ = MessageBox.Show(Resources.MicrosoftWordIsNotAValidOutputChoiceForTheSelectedReport);
						}
						// Same fallback as above. For the AMASS report the set holds only PDF, so
						// the box snaps back to PDF.
						this.OutputFileTypeComboBox.SelectedIndex = this.WordAndPdfOutputTypes[selectedReport].First();
						return;
					}
				}
			}
			else if (this.MainTabControl.SelectedTab == this.UserDefinedReportsTab)
			{
				// User-defined reports are macro-driven. Word shows a message and falls back to
				// Screen, while PDF falls back silently.
				if (this.OutputFileTypeComboBox.SelectedIndex == (int)OutputIndicies.Word)
				{
					// This reset raises the handler again, and the nested call then hides the file
					// controls for Screen.
					_ = MessageBox.Show(Resources.MicrosoftWordIsNotAValidOutputChoiceForTheSelectedReport);
					this.OutputFileTypeComboBox.SelectedIndex = (int)OutputIndicies.Screen;
					return;
				}
				if (this.OutputFileTypeComboBox.SelectedIndex == (int)OutputIndicies.PDF)
				{
					this.OutputFileTypeComboBox.SelectedIndex = (int)OutputIndicies.Screen;
					return;
				}
			}

			// Every path that did not return reaches this point, including the DHIS2 tab, where no
			// validation branch runs.
			if (this.OutputFileTypeComboBox.SelectedIndex is (int)OutputIndicies.Screen)
			{
				// Screen output has no file, so the name, its label and the browse button are all
				// hidden.
				this.txtOutputFilename.Visible = false;
				this.lblFileName.Visible = false;
				this.OutputFileBrowseButton.Visible = false;
			}
			else
			{
				// Any file output shows the three controls again and rebuilds the default name for
				// the new extension.
				this.txtOutputFilename.Visible = true;
				this.lblFileName.Visible = true;
				this.OutputFileBrowseButton.Visible = true;
				// Update default file name
				this.GetDefaultOutputFilename();
			}
		}
		private void TabChanged(object s, EventArgs e)
		{
			// Resetting to Screen raises the combo handler first. Selecting the first item below
			// can then switch the combo again (to Word or PDF on the Word tab), which is why the
			// non-Screen check at 1721 still matters.
			this.OutputFileTypeComboBox.SelectedIndex = (int)OutputIndicies.Screen;

			// The output combo was reset to Screen just above, even on this tab.
			if (this.MainTabControl.SelectedTab == this.DHIS2_Tab)
			{
				// The DHIS2 tab chooses its own output, so the output panel is disabled there.
				this.OutputFilePanel.Enabled = false;
			}
			else
			{
				if (this.MainTabControl.SelectedTab == this.ExcelAndScreenReportsTab)
				{
					// Clearing the selection first ensures the line below raises
					// SelectedIndexChanged even when item 0 was already selected.
					this.ExcelAndScreenListView.SelectedItems.Clear();
					// The standard lists are assumed to be non-empty here; only the user-defined
					// list is guarded.
					this.ExcelAndScreenListView.Items[0].Selected = true;
				}
				else if (this.MainTabControl.SelectedTab == this.WordAndPdfReportsTab)
				{
					this.WordReportsListView.SelectedItems.Clear();
					this.WordReportsListView.Items[0].Selected = true;
				}
				else
				{
					this.UserDefinedReportsListView.SelectedItems.Clear();
					// A user folder can be empty, so the list is checked before any item is
					// selected.
					if (this.UserDefinedReportsListView.Items.Count > 0)
						this.UserDefinedReportsListView.Items[0].Selected = true;
				}
				// Re-enabled on every tab except DHIS2, matching what ToggleControls does.
				this.OutputFilePanel.Enabled = true;
				if (this.OutputFileTypeComboBox.SelectedIndex != (int)OutputIndicies.Screen)
				{
					this.GetDefaultOutputFilename();
				}
			}
		}
		private void cmdCancel_Click(object eventSender, EventArgs eventArgs)
		{
			// Only the flags change through AskCancel. This handler does not touch the worker
			// directly.
			_ = this.AskCancel();
		}

		private void CmdBrowse_1_Click(object sender, EventArgs e)
		{
			try
			{
				Cursor = Cursors.WaitCursor;

				using SaveFileDialog dialog = new();
				// The current text may be a full path. Only its name and extension seed the
				// dialog.
				string currentOutputFile = this.txtOutputFilename.Text;
				string currentOutputFileName = Path.GetFileName(currentOutputFile);
				string currentOutputFileExt = Path.GetExtension(currentOutputFile);
				// get dialog box defaults

				dialog.InitialDirectory = Globals.s_applicationOutputPathCurrent;
				// The dialog opens in the current output folder, not the folder in the text box,
				// with the old name already filled in.
				dialog.FileName = currentOutputFileName;
				// For an output of ".ext" this gives "ext files | *.ext". With no extension the
				// filter becomes " files | *".
				dialog.Filter = currentOutputFileExt + " files | *" + currentOutputFileExt;
				dialog.Title = Resources.OutputFiles;

				// A cancelled dialog leaves the text box unchanged.
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					// The dialog returns the full path chosen by the user.
					this.txtOutputFilename.Text = dialog.FileName;
				}
			}
			finally
			{
				Cursor = Cursors.Arrow;
			}
		}

		private void cmdNewReport_Click(object sender, EventArgs e)
		{
			string reportPath;
			string reportName = string.Empty;
			reportPath = this._currentReportPath;
			using (CreateReport dialog = new())
			{
				// "NEW" mode opens with the current folder and an empty report name.
				dialog.LoadForm("NEW", reportPath, reportName);

				_ = FormHelper.ShowModalChild(this, dialog, false, FormStartPosition.CenterParent);
				// The dialog's options are read back whatever the result, so a cancel also returns
				// whatever path and name the dialog holds.
				dialog.RetrieveFormOptions(ref reportPath, ref reportName);
			}

			// An empty path from the dialog keeps the current folder. A non-empty one becomes the
			// folder listed from now on.
			if (!string.IsNullOrEmpty(reportPath))
			{
				// The folder the new report was saved in becomes the listed folder.
				this._currentReportPath = reportPath;
			}
			else
			{
				reportPath = this._currentReportPath;
			}
			// The returned name preselects the new report when it is in the listed folder.
			this.PopulateReportsList(this.UserDefinedReportsListView, this.UserDefinedCurrentReportPathLabel, ref reportPath, ref reportName);

		}

		private void cmdEdit_Click(object sender, EventArgs e)
		{
			// Edit needs a selected report, so it does nothing when none is selected.
			if (this.UserDefinedReportsListView.SelectedItems.Count == 0)
			{
				return;
			}
			FileInfo selectedReportFileInfo = ((FileInfo)this.UserDefinedReportsListView.SelectedItems[0].Tag);
			string reportPath = selectedReportFileInfo.DirectoryName + Conversions.ToString(Path.DirectorySeparatorChar);
			string reportName = selectedReportFileInfo.Name;

			using (CreateReport dialog = new())
			{

				// "EDIT" mode opens the selected report by its own folder and file name.
				dialog.LoadForm("EDIT", reportPath, reportName);

				_ = FormHelper.ShowModalChild(this, dialog, false, FormStartPosition.CenterParent);
				dialog.RetrieveFormOptions(ref reportPath, ref reportName);
			}

			if (!string.IsNullOrEmpty(reportPath))
			{
				this._currentReportPath = reportPath;
			}
			else
			{
				reportPath = this._currentReportPath;
			}
			// Refreshes the list and reselects the edited report by name.
			this.PopulateReportsList(this.UserDefinedReportsListView, this.UserDefinedCurrentReportPathLabel, ref reportPath, ref reportName);

		}

		private void UserDefinedReportsDeleteReportButton_Click(object sender, EventArgs e)
		{
			// With nothing selected, this stays the current folder and is written back unchanged
			// below.
			string reportPath = this._currentReportPath;

			if (this.UserDefinedReportsListView.SelectedItems.Count > 0)
			{
				FileInfo selectedReportFileInfo = ((FileInfo)this.UserDefinedReportsListView.SelectedItems[0].Tag);
				reportPath = selectedReportFileInfo.DirectoryName + Conversions.ToString(Path.DirectorySeparatorChar);
				string reportName = selectedReportFileInfo.Name;

				// The prompt shows the translated list text, not the file name.
				if (MessageBox.Show(this.UserDefinedReportsListView.SelectedItems[0].Text + "\r\n\r\n" + Resources.DoYouWantToDeleteThisReport, Resources.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					// File.Delete removes the report from disk immediately, with no recycle bin.
					File.Delete(selectedReportFileInfo.FullName);
					// The deleted name no longer matches any file, so PopulateReportsList selects
					// the first report.
					this.PopulateReportsList(this.UserDefinedReportsListView, this.UserDefinedCurrentReportPathLabel, ref reportPath, ref reportName);
				}
			}

			// The selected report's folder becomes the current one even when the user answers No.
			if (!string.IsNullOrWhiteSpace(reportPath))
			{
				this._currentReportPath = reportPath;
			}
		}

		private void UserDefinedReportsCopyButton_Click(object sender, EventArgs e)
		{
			string reportPath = this._currentReportPath;

			if (this.UserDefinedReportsListView.SelectedItems.Count > 0)
			{
				FileInfo selectedReportFileInfo = ((FileInfo)this.UserDefinedReportsListView.SelectedItems[0].Tag);

				reportPath = selectedReportFileInfo.DirectoryName + Conversions.ToString(Path.DirectorySeparatorChar);
				string reportName = selectedReportFileInfo.Name;

				// Copy names are built from the translated report name, not from the file name.
				string friendlyName = modAnalysisRoutines.MacroAnalyses.GetTranslatedReportName(reportPath, reportName);
				int i;
				string newName;
				// Copy names work like this: "Report" becomes "Report-1" and "Report-3" becomes
				// "Report-4". "Report-9" becomes "Report-9-1" because only suffixes below 9 are
				// incremented, and "A-B" becomes "A-B-1".
				if (Strings.InStr(friendlyName, "-", CompareMethod.Binary) is 0)
				{
					newName = friendlyName + "-1";
				}
				else
				{
					int c = 0;
					// Mid is one-based, so the scan runs from the last character to the first and
					// stops at the last hyphen. For "A-B-2", c becomes 4 and temp becomes "2".
					for (i = friendlyName.Length; i >= 1; i--)
					{
						if (Strings.Mid(friendlyName, i, 1) == "-")
						{
							c = i;
							break;
						}
					}
					string temp = Strings.Mid(friendlyName, c + 1);
					// For "A-B-2" the tail "2" is numeric and below 9, so the new name is "A-B-3".
					if (Information.IsNumeric(temp) && Conversion.Val(temp) < 9d)
					{
						newName = Strings.Left(friendlyName, c - 1) + "-" + (Conversion.Val(temp) + 1d).ToString();
					}
					else
					{
						newName = friendlyName + "-1";
					}
				}
				// The InputBox returns an empty string on Cancel, and the check below then skips
				// the copy.
				string newReportName = Interaction.InputBox(Resources.WhatIsTheNameOfTheNewReport, "Copy", newName);
				string copiedReportPath;
				string copiedReportName;


				if (!string.IsNullOrEmpty(newReportName))
				{
					copiedReportPath = reportPath;
					// The copy keeps the source folder. Only the name changes, with the report
					// extension added.
					copiedReportName = newReportName + FileExtensions.Report;
					// The copy's folder is shared as the common dialog path for other dialogs to
					// start from.
					Globals.s_commonDialogPath = copiedReportPath;
					// Both sides share the same path, so in practice this compares file names
					// without regard to case.
					if (copiedReportPath + copiedReportName.NullSafeUpperInvariant() == reportPath + reportName.NullSafeUpperInvariant())
					{
						// The copy must not overwrite its own source, so matching names stop it
						// here.
						_ = Interaction.MsgBox(reportPath + reportName + "\r\r" + Resources.YouCannotGiveTheSameNameToBothFiles, MsgBoxStyle.OkOnly, null);
					}
					else
					{
						bool fileDoesNotExist = false;
						// ReplaceFile is called only when FileExists returns true. Either a false
						// first test or a true ReplaceFile result lets the copy go ahead.
						if (!modDatabaseTools.FileExists(copiedReportPath, copiedReportName, true, ref fileDoesNotExist) || FileHelper.ReplaceFile(copiedReportPath, copiedReportName, true))
						{
							using (StreamReader sreader = new(reportPath + reportName))
							using (StreamWriter swriter = new(copiedReportPath + copiedReportName))
							{
								// Only the first line is replaced, with the new "Report name="
								// line. Every other line is copied unchanged, and an empty source
								// gives an empty copy.
								bool doneIt = true;
								// The copy is read and written line by line, so line endings are
								// rewritten by WriteLine.
								while (!sreader.EndOfStream)
								{
									string inStr = sreader.ReadLine();
									if (!doneIt)
									{
										swriter.WriteLine(inStr);
									}
									else
									{
										swriter.WriteLine($"Report name={newReportName}");
									}
									doneIt = false;
								}
							}
							// After the refresh, the new copy is the selected report.
							reportPath = copiedReportPath;
							reportName = copiedReportName;
							this.PopulateReportsList(this.UserDefinedReportsListView, this.UserDefinedCurrentReportPathLabel, ref reportPath, ref reportName);
						}
					}
				}
			}

			// The current folder is updated only when a path is known.
			if (!string.IsNullOrEmpty(reportPath))
			{
				this._currentReportPath = reportPath;
			}
		}

		private void F2_ButtonPressed(object s, System.Windows.Forms.KeyEventArgs e)
		{
			// F2 starts an edit only on the user-defined tab and only with exactly one report
			// selected.
			if (this.MainTabControl.SelectedTab == this.UserDefinedReportsTab
			&& this.UserDefinedReportsListView.SelectedItems.Count == 1 && e.KeyCode == System.Windows.Forms.Keys.F2)
				this.UserDefinedReportsListView.SelectedItems[0].BeginEdit();
		}

		private void UserDefinedReportNameEdited(object s, System.Windows.Forms.LabelEditEventArgs e)
		{
			// The sender is the list that raised the edit. With no selection there is no report
			// file to update.
			if (((System.Windows.Forms.ListView)s).SelectedItems.Count > 0)
			{
				string newReportName = e.Label;
				// e.Label is null when the edit ends unchanged, and IsNullOrWhiteSpace also
				// rejects blank names.
				if (string.IsNullOrWhiteSpace(newReportName))
				{
					// Cancelling the edit keeps the old label on screen.
					e.CancelEdit = true;
				}
				else
				{
					FileInfo selectedReportFileInfo = ((FileInfo)this.UserDefinedReportsListView.SelectedItems[0].Tag);
					string reportPath = selectedReportFileInfo.DirectoryName + Conversions.ToString(Path.DirectorySeparatorChar);
					string reportName = selectedReportFileInfo.Name;
					// A missing file is skipped. The new label then shows in the list but is not
					// written to disk.
					if (File.Exists(reportPath + reportName))
					{
						// GetTempFileName creates an empty file under the user's temp folder, and
						// the rewrite goes there first.
						string tempFileName = Path.GetTempFileName();
						using (StreamReader sreader = new StreamReader(reportPath + reportName))
						using (StreamWriter swriter = new StreamWriter(tempFileName))
						{
							// Ensures that only the first matching line is replaced, even if a
							// later line also starts with the same prefix.
							bool changed = false;
							while (!sreader.EndOfStream)
							{
								string ln = sreader.ReadLine();
								// Only the first "Report name=" line, matched without regard to
								// case, is rewritten. The file name stays the same, and a file
								// with no such line is rewritten unchanged.
								if (!changed && ln.StartsWith("Report name=", StringComparison.InvariantCultureIgnoreCase))
								{
									// The stored prefix is written in this exact case, whatever
									// case the matched line used.
									ln = "Report name=" + newReportName;
									changed = true;
								}
								swriter.WriteLine(ln);
							}
						}
						// The rewrite goes to a temporary file first, and the original is deleted
						// only once that file is complete.
						File.Delete(reportPath + reportName);
						// The rewritten temporary file takes the original's place under the same
						// file name.
						File.Move(tempFileName, reportPath + reportName);
					}
				}
			}
		}
		private void UserDefinedRenameButton_Click(object sender, EventArgs e)
		{
			if (this.UserDefinedReportsListView.SelectedItems.Count > 0)
			{
				// Editing is switched on again before BeginEdit, which needs LabelEdit to be true.
				this.UserDefinedReportsListView.LabelEdit = true;
				this.UserDefinedReportsListView.SelectedItems[0].BeginEdit();
			}
		}

		private void cmdSelectFiles_Click(object eventSender, EventArgs eventArgs)
		{
			// Only CALNEVIO-format data files are offered by this dialog.
			string strFileType = DataFileFormats.CALNEVIO;

			using FileSelection dialog = new(this._quickAnalysisFiles, strFileType, Globals.s_sessionLastPath, Globals.Laboratory.LaboratoryName, Globals.Laboratory.LaboratoryCode, Globals.Analysis.SeparateFileUser, true, true, Globals.s_dataFileFavorites); 
			// The dialog opens with the current list, the last session folder, the laboratory name
			// and code, and the saved favourites.
			if (FormHelper.ShowModalChild(this, dialog, false, FormStartPosition.CenterParent) is DialogResult.OK)
			{
				// The new file list, session folder, separate-file flag and favourites are all
				// written back only on OK.
				dialog.RetrieveFormOptions(ref this._quickAnalysisFiles, ref Globals.s_sessionLastPath, ref Globals.Analysis.SeparateFileUser, ref Globals.s_dataFileFavorites);
			}
		}

		private void SelectOrganismsButton_Click(object sender, EventArgs e)
		{

			// A single "ALL" entry is cleared to an empty one-based array, so the picker opens
			// with nothing selected instead of one literal "ALL" organism.
			if (Information.UBound(Globals.s_analysisOrganisms, 1) is 1 && Globals.s_analysisOrganisms[1].Code is "ALL")
			{
				// A single "ALL" entry is replaced by an empty one-based array.
				Globals.s_analysisOrganisms = new Organism[1];
			}
			using SelectOrganismsForm selectedOrganismForm = new(SelectOrganismsForm.FormModeOptions.MultiSelect);
			// The organism grouping choice travels with the organism list, both in and out.
			selectedOrganismForm.InitializeOrganismList(Globals.s_analysisOrganisms, Globals.Analysis.GroupOrganismsUser);

			if (FormHelper.ShowModalChild(this, selectedOrganismForm, false, FormStartPosition.CenterParent) is DialogResult.OK)
			{
				// The selection replaces the global organism list only on OK.
				selectedOrganismForm.RetrieveFormOptions(ref Globals.s_analysisOrganisms, ref Globals.Analysis.GroupOrganismsUser);
			}
		}

		private void IsolateCriteriaButton_Click(object eventSender, EventArgs eventArgs)
		{
			using (IsolateCriteriaList isolateCriteriaList = new())
			{
				// The export field arrays from FormLoadHandler are passed by ref, so the dialog
				// can read and update them.
				isolateCriteriaList.GetIsolateCriteria(ref this._localExportLabFieldNames, ref this._localExportFieldTypes, ref this._localExportFieldLengths, ref this._localExportFieldDescriptions);
				// The result is ignored. The dialog is expected to update the shared criteria
				// itself.
				_ = FormHelper.ShowModalChild(this, isolateCriteriaList, false, FormStartPosition.CenterParent);
			}

			// The abridged drug criteria are rebuilt however the dialog closed, so they always
			// follow s_drugCriteria.
			modAnalysisRoutines.ParseDrugCriteriaAbridged(ref Globals.s_drugCriteria, ref Globals.s_drugCriteriaAbridged);
		}

		private void OnePerPatientButton_Click(object sender, EventArgs e)
		{
			using OnePerPatientConfiguration configuration = new(Globals.s_analysisOptions);
			if (FormHelper.ShowModalChild(this, configuration, false, FormStartPosition.CenterParent) is DialogResult.OK)
			{
				// The returned options replace the global one-per-patient settings only on OK.
				Globals.s_analysisOptions = configuration.RetrieveResults();
			}
		}

		private void cmdExit_Click(object eventSender, EventArgs eventArgs)
		{
			// Closing goes through CancelThreadOnFormClose, which asks first if a run is still
			// busy.
			this.Close();
		}

		private void ExcelAndScreenReportsListView_SelectedIndexChanged(object s, EventArgs e)
		{
			ListView excelListView = (ListView)s;
			if (excelListView.SelectedItems.Count > 0)
			{
				// Word and PDF are not valid for Excel reports, so either one is reset to Screen.
				if (this.OutputFileTypeComboBox.SelectedIndex is (int)OutputIndicies.PDF or (int)OutputIndicies.Word)
				{
					if (this.OutputFileTypeComboBox.SelectedIndex != (int)OutputIndicies.Screen)
					{
						// Changing the index raises cmbOutputDestinations_SelectedIndexChanged,
						// which hides the file controls.
						this.OutputFileTypeComboBox.SelectedIndex = (int)OutputIndicies.Screen;
					}
				}
			}

			// On the Excel tab, Options applies only to the antibiogram.
			this.ExcelAndScreenOptionsButton.Enabled = excelListView.SelectedItems.Count > 0
				&& excelListView.SelectedItems[0].Index is (int)ExcelAndScreenReportIndicies.Antibiogram;

			// The default name is rebuilt from the newly selected report.
			this.GetDefaultOutputFilename();
		}
		private void WordAndPdfReportsListView_SelectedIndexChanged(object s, EventArgs e)
		{
			ListView wordListView = (ListView)s;
			
			// About is visible only for AMASS. Choosing AMASS forces PDF, and any other report
			// forces Word.
			this.WordAndPdfAboutButton.Visible = wordListView.SelectedItems.Count > 0 && wordListView.SelectedItems[0].Index is (int)WordAndPdfReportIndicies.AmassReport;

			// Each change of selection forces the output type that fits that report.
			if (wordListView.SelectedItems.Count > 0)
			{
				if (wordListView.SelectedItems[0].Index is (int)WordAndPdfReportIndicies.AmassReport)
				{
					if (this.OutputFileTypeComboBox.SelectedIndex != (int)OutputIndicies.PDF)
					{
						this.OutputFileTypeComboBox.SelectedIndex = (int)OutputIndicies.PDF;
					}
				}
				else if (this.OutputFileTypeComboBox.SelectedIndex is (int)OutputIndicies.PDF)
				{
					// A report other than AMASS cannot use PDF, so Word is chosen.
					this.OutputFileTypeComboBox.SelectedIndex = (int)OutputIndicies.Word;
				}
				else if (this.OutputFileTypeComboBox.SelectedIndex != (int)OutputIndicies.Word)
				{
					this.OutputFileTypeComboBox.SelectedIndex = (int)OutputIndicies.Word;
				}
			}

			// Options applies only to the antibiogram and epidemiology Word reports.
			this.WordAndPdfOptionsButton.Enabled = wordListView.SelectedItems.Count > 0
				&& wordListView.SelectedItems[0].Index is (int)WordAndPdfReportIndicies.AntibiogramReport or (int)WordAndPdfReportIndicies.EpidemiologyReport;

			// The default name is rebuilt for the chosen report and output type.
			this.GetDefaultOutputFilename();
		}
		private void UserDefinedReportsListView_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			ListView localUserDefinedReportsListView = (ListView)eventSender;
			// The format is always empty here, so the full six-item output list is rebuilt.
			this._outputFileFormat = string.Empty;
			// Every button that acts on a report depends on whether one is selected.
			bool reportSelected = localUserDefinedReportsListView.SelectedItems.Count > 0;

			//Update the path label
			if (reportSelected)
			{
				FileInfo selectedReportFileInfo = ((FileInfo)localUserDefinedReportsListView.SelectedItems[0].Tag);
				// The label shows the full path of the selected report file.
				this.UserDefinedCurrentReportPathLabel.Text = selectedReportFileInfo.FullName;
			}
			else
			{
				// With no selection the label is left blank.
				this.UserDefinedCurrentReportPathLabel.Text = string.Empty;
			}

			//Set buttons accordingly
			this.cmdEdit.Enabled = reportSelected;
			this.UserDefinedRenameButton.Enabled = reportSelected;
			this.UserDefinedReportsDeleteReportButton.Enabled = reportSelected;
			// Copy, delete, rename and edit are enabled together.
			this.UserDefinedReportsCopyButton.Enabled = reportSelected;

			//Apparently need this to make sure the dropdown is setup properly
			this.FillOutputDestinations(ref _outputFileFormat);

			//Set default output file name
			GetDefaultOutputFilename();
		}
		private void ResizeListViewColumns(object s, EventArgs e)
		{
			ListView listView = (ListView)s;
			// A list without columns is left unchanged.
			if (listView.Columns.Count > 0)
			{
				// The first column fills 98% of the client width, so 950 gives 931.
				listView.Columns[0].Width = Convert.ToInt32(listView.ClientSize.Width * 0.98);
			}
		}
		private void SortUserDefinedList(object s, ColumnClickEventArgs e)
		{
			ListView listView = (ListView)s;
			// The Tag of the clicked column holds its current sort order between clicks.
			ColumnHeader clickedCol = listView.Columns[e.Column];
			// An untagged or descending column sorts ascending with image 0, otherwise descending
			// with image 1. The arrows on the other columns are cleared below.
			if (clickedCol.Tag == null || (SortOrder)clickedCol.Tag is SortOrder.Descending)
			{
				// The first click on a column, or a click after a descending sort, sorts
				// ascending.
				clickedCol.Tag = SortOrder.Ascending;
				clickedCol.ImageIndex = 0;
			}
			else
			{
				// A second click sorts descending.
				clickedCol.Tag = SortOrder.Descending;
				clickedCol.ImageIndex = 1;
			}

			((ListViewItemComparer)listView.ListViewItemSorter).ChangeSortOrder(e.Column, (SortOrder)clickedCol.Tag);
			// Sort applies the comparer's new column and order to the whole list.
			listView.Sort();

			foreach (ColumnHeader col in listView.Columns)
			{
				// Only the clicked column keeps a sort arrow. The others are cleared.
				if (col != clickedCol)
				{
					col.ImageKey = string.Empty;
					col.ImageIndex = -1;
					col.TextAlign = col.TextAlign;
				}
			}
		}
		private void InitializeStandardReportLists()
		{
			// Standard reports are stored on disk named 1. Patients.rpt, 2. Organisms.rpt, etc.
			// Sort them by their numeric prefix.
			Regex numericPartRegex = new Regex("^\\d+", RegexOptions.Compiled);
			// Sorting by the numeric prefix keeps the list positions aligned with the report index
			// enums. A plain name sort would put "10." before "2.".
			foreach (FileInfo report in new DirectoryInfo(Globals.ApplicationStandardReportsMacroTemplatePath)
				.GetFiles("*.rpt")
				.OrderBy(rpt => numericPartRegex.Match(rpt.Name).Value.ToInvariantInt()))
			{
				// Standard reports are named by their full path. A report with an empty translated
				// name is not listed.
				string friendlyName = modAnalysisRoutines.MacroAnalyses.GetTranslatedReportName(report.FullName);
				if (!string.IsNullOrEmpty(friendlyName))
				{
					// The FileInfo tag is what every handler reads back to build report paths.
					ListViewItem report_item = new(friendlyName) { Tag = report };

					// Placement on a tab depends only on "(Excel)" in the file name. Reports whose
					// translated name is empty are skipped, which shifts the positions that the
					// Excel, Word and PDF index enums and dictionaries assume.
					if (report.Name.Contains("(Excel)"))
					{
						_ = this.ExcelAndScreenListView.Items.Add(report_item);
					}
					else
					{
						// Any report without "(Excel)" in its file name goes to the Word/PDF tab.
						_ = this.WordReportsListView.Items.Add(report_item);
					}
				}
			}
		}

		private void WordAndPdfAboutButton_Click(object sender, EventArgs e)
		{
			using AMASS_AboutForm amassAboutForm = new();
			// The About form is shown modally, and its result is ignored.
			_ = FormHelper.ShowModalChild(this, amassAboutForm, false, FormStartPosition.CenterParent);
		}

		private void OptionsButton_Click(object sender, EventArgs e)
		{
			using QuickAnalyisOptionsForm dialog = new(this._antibiogramMinimumNumberOfIsolates, this._antibiogramMinimumPercentageOfIsolates, this._antibiogramUseNonResistantStatistics, this._antibiogramUseIntrinsicResistanceRules);

			// Both Options buttons use this handler, so the same four values serve the Excel and
			// Word reports.
			if(FormHelper.ShowModalChild(this, dialog, false, FormStartPosition.CenterParent) is DialogResult.OK)
			{
				// The four values change only on OK. Cancel keeps the previous settings.
				dialog.RetrieveFormOptions(ref this._antibiogramMinimumNumberOfIsolates, ref this._antibiogramMinimumPercentageOfIsolates, ref this._antibiogramUseNonResistantStatistics, ref this._antibiogramUseIntrinsicResistanceRules);
			}
		}

		private void ToggleControls(bool enabled)
		{
			// During a run the tabs and filters are locked, so the selections the worker reads
			// cannot change.
			this.MainTabControl.Enabled = enabled;
			this.InputFileAndFiltersPanel.Enabled = enabled;
			// The output panel stays disabled on the DHIS2 tab even when the controls are
			// re-enabled.
			this.OutputFilePanel.Enabled = MainTabControl.SelectedTab != DHIS2_Tab && enabled;
			// Begin and Exit are hidden while busy, and Cancel takes their place.
			this.cmdBeginAnalysis.Visible = enabled;
			this.cmdExit.Visible = enabled;
			// Cancel is re-enabled on every toggle because AskCancel disables it once the user
			// confirms.
			this.cmdCancel.Enabled = true;
			this.cmdCancel.Visible = !enabled;
			// The two progress labels are visible only while a run is in progress.
			this.AnalysisInProgressLabel.Visible = !enabled;
			this.AnalysisSummaryMessageLabel.Visible = !enabled;
			if (enabled)
			{
				this.Cursor = Cursors.Arrow;
			}
			else
			{
				this.Cursor = Cursors.WaitCursor;
			}
		}

		private void FillOutputDestinations(ref string theQuickReportFormat)
		{
			int oldOutputSelectedIndex;
			ComboBox outputCombobox;
			outputCombobox = this.OutputFileTypeComboBox;
			// Saved before the list is cleared, because clearing the items resets SelectedIndex to
			// −1.
			oldOutputSelectedIndex = outputCombobox.SelectedIndex;

			// Start List
			outputCombobox.Items.Clear();
			// An EARS-Net/CAESAR format gets a two-item list of Screen and Text only.
			if (Operators.CompareString(theQuickReportFormat, DataFileFormats.EARSNetCAESAR, false) == 0)
			{
				outputCombobox.Items.Add(Resources.Screen);
				outputCombobox.Items.Add(Resources.Text); // txt
			}
			else
			{
				// Item order must match OutputIndicies (Screen=0 … SQLite=5). Every SelectedIndex
				// comparison and assignment in this form relies on that match.
				outputCombobox.Items.Add(Resources.Screen);
				// The product names are not translated, and only Screen and SQLite come from
				// resources.
				outputCombobox.Items.Add("Microsoft Excel");
				outputCombobox.Items.Add("Microsoft Access");
				outputCombobox.Items.Add("Microsoft Word");
				outputCombobox.Items.Add("PDF");
				outputCombobox.Items.Add(TorroTec.Properties.Resources.NonTranslatedResources.SQLite);
			}
			// The previous choice is kept if it still exists; otherwise the first item is
			// selected. When the two-item EARS-Net list is shown, any index above 1 falls back to
			// 0.
			if (0 <= oldOutputSelectedIndex && oldOutputSelectedIndex <= (outputCombobox.Items.Count - 1))
			{
				// Assigning the index after Clear always changes it from −1, so
				// cmbOutputDestinations_SelectedIndexChanged runs.
				outputCombobox.SelectedIndex = oldOutputSelectedIndex;
			}
			else
			{
				// An out-of-range or −1 old index falls back to Screen.
				outputCombobox.SelectedIndex = 0;
			}
		}
		private void PopulateReportsList(ListView listViewControl, Label? pathLabel, ref string theCurrentReportPath, ref string theCurrentReportFileName)
		{
			// The DHIS2 list passes a null label, so no path is shown for it.
			if (!(pathLabel is null))
				pathLabel.Text = theCurrentReportPath;

			// Start list
			listViewControl.Items.Clear();
			// DirectoryInfo.GetFiles throws when the folder does not exist, and this method does
			// not catch that.
			foreach (FileInfo report in new DirectoryInfo(theCurrentReportPath).GetFiles("*.rpt"))
			{
				// User-defined and DHIS2 reports are named by folder plus file name.
				string friendlyName = modAnalysisRoutines.MacroAnalyses.GetTranslatedReportName(theCurrentReportPath, report.Name);
				if (!string.IsNullOrEmpty(friendlyName))
				{
					ListViewItem report_item = new(friendlyName) { Tag = report };
					_ = listViewControl.Items.Add(report_item);
					// The file whose name matches, ignoring case, is preselected. If none matches,
					// the first item is selected below.
					if (theCurrentReportFileName.NullSafeUpperInvariant() == report.Name.NullSafeUpperInvariant())
					{
						// With MultiSelect off, selecting this item clears any other selection.
						report_item.Selected = true;
					}
				}
			}

			if (listViewControl.Items.Count > 0 && listViewControl.SelectedItems.Count == 0)
			{
				// With no name match and at least one report, the first report is selected.
				listViewControl.Items[0].Selected = true;
			}
		}

		private void GetDefaultOutputFilename()
		{
			// extension will depend on what file type is chosen
			string extension = string.Empty;
			// A tab with no selected report leaves this name empty, giving a name that starts with
			// "-".
			string newFilename = string.Empty;
			// Screen has no case here, so its extension stays empty.
			switch (this.OutputFileTypeComboBox.SelectedIndex)
			{
				case (int)OutputIndicies.Excel:
					extension = FileExtensions.Excel;
					break;
				case (int)OutputIndicies.Access:
					extension = FileExtensions.Access;
					break;
				case (int)OutputIndicies.Word:
					extension = FileExtensions.Word;
					break;
				case (int)OutputIndicies.PDF:
					extension = FileExtensions.PDF;
					break;
				case (int)OutputIndicies.SQLite:
					extension = FileExtensions.SQLite;
					break;
			}
			// Default output filename will depend on what report is chosen
			if (this.MainTabControl.SelectedTab == this.ExcelAndScreenReportsTab)
			{
				// The standard lists drop their numeric prefix from the default name.
				if (this.ExcelAndScreenListView.SelectedItems.Count > 0)
				{
					newFilename = this.ExcelAndScreenListView.SelectedItems[0].Text;
					// This drops everything up to the first space, so "3. Alerts" becomes
					// "Alerts". A name without a space is kept whole because IndexOf returns −1.
					newFilename = newFilename.Substring(newFilename.IndexOf(" ") + 1);
				}
			}
			else if (this.MainTabControl.SelectedTab == this.WordAndPdfReportsTab)
			{
				if (this.WordReportsListView.SelectedItems.Count > 0)
				{
					newFilename = this.WordReportsListView.SelectedItems[0].Text;
					newFilename = newFilename.Substring(newFilename.IndexOf(" ") + 1);
				}
			}
			else if (this.UserDefinedReportsListView.SelectedItems.Count > 0)
			{
				// Any tab other than the two standard ones, DHIS2 included, takes its name from
				// the user-defined list's selection.
				newFilename = this.UserDefinedReportsListView.SelectedItems[0].Text;
			}
			// Result: output folder + name + "-" + yyyy-MM-dd + extension. Screen output has no
			// extension.
			this.txtOutputFilename.Text = (CALNEVIO_Main.UsePath(ref Globals.s_applicationOutputPathCurrent) + newFilename + "-" + System.DateTime.Now.ToInvarientString("yyyy-MM-dd") + extension);
		}
		/// <summary>
		/// Answering Yes disables Cancel so it cannot be confirmed twice, and it raises
		/// s_userRequestedCancellation. A true result lets a pending form close go ahead.
		/// </summary>
		private bool AskCancel()
		{
			// Asks the user to confirm cancelling before any flag is set.
			if (MessageBox.Show(Resources.DoYouWantToCancelTheAnalysis, Resources.Cancel, MessageBoxButtons.YesNo) is DialogResult.Yes)
			{
				// Stays disabled until the next ToggleControls call re-enables it.
				this.cmdCancel.Enabled = false;
				// Only the user-request flag is set here. CancelAnalysis itself is left for the
				// analysis code.
				Globals.s_userRequestedCancellation = true;
				return true;
			}
			// Answering No leaves the run going and keeps a pending close from going ahead.
			return false;
		}
	}
}
