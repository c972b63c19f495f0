/*
 * Holds the option state for combining, encrypting and exporting CALNEVIO data files to many
 * surveillance formats, and handles this form's setup and teardown. On load it subscribes this
 * form's progress handlers to several static progress events, fixes the input format to CALNEVIO,
 * runs each format's setup routine, binds the export-format and output-file-type combo boxes to
 * display/value pairs, and sets the reporting period to the previous calendar year. On close it
 * keeps the form open while a busy worker is running, unless a cancel is already pending or the
 * user agrees to cancel, and then removes the same static subscriptions it added on load. The
 * private properties hold per-format choices, each starting from the default given in its
 * initializer. The encryption configuration button edits the laboratory's encryption settings in a
 * modal dialog and saves them only when the dialog returns OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using CALNEVIO.AMRIS;
using CALNEVIO.DataManipulationExtension;
using static CALNEVIO.GLASS.Library.MacroPreparation;
using CALNEVIO.CALTELIO;
using TorroTec;
namespace CALNEVIO
{
    internal partial class ExportCALNEVIO_Data : FormTemplate
    {
        /// <summary>
        /// Starts true, so patient information is encrypted unless the user turns it off.
        /// </summary>
        private bool EncryptPatientInformation { get; set; } = true;

        private string EARSNetDataSource { get; set; } = string.Empty;

        /// <summary>
        /// Starts at -1; the EARS-Vet and GLASS year properties below start at the same value,
        /// while TelviRen_DataYear has no initializer.
        /// </summary>
        private int EARSNetDataYear { get; set; } = -1;

        /// <summary>
        /// Both WHO blood culture dates start at DateTime.MinValue. The load handler fills the
        /// report period date pickers, not these properties.
        /// </summary>
        private DateTime WHO_BloodCulture_ReportPeriodStartDate { get; set; } = DateTime.MinValue;

        private DateTime WHO_BloodCulture_ReportPeriodEndDate { get; set; } = DateTime.MinValue;

        /// <summary>
        /// The CALTELIO period dates also start at DateTime.MinValue. Nothing in this part of the
        /// class assigns them.
        /// </summary>
        private DateTime CALTELIO_ReportPeriodStartDate { get; set; } = DateTime.MinValue;
        private DateTime CALTELIO_ReportPeriodEndDate { get; set; } = DateTime.MinValue;
        /// <summary>
        /// Has no initializer, so it starts at 0, not at -1 like the other year properties.
        /// </summary>
        private int TelviRen_DataYear { get; set; }
        /// <summary>
        /// Each TelviRen filter value (year, representativeness, surveillance program) has a
        /// matching Apply...Filter flag. All three flags start false, so no filter is applied until
        /// the user sets one.
        /// </summary>
        private bool TelviRen_ApplyDataYearFilter { get; set; }
        private string TelviRen_DataRepresentativeness { get; set; } = string.Empty;

        private bool TelviRen_ApplyDataRepresentativenessFilter { get; set; }

        private string TelviRen_SurveillanceProgram { get; set; } = string.Empty;

        private bool TelviRen_ApplySurveillanceProgramFilter { get; set; }

        /// <summary>
        /// This flag and the two after it start false.
        /// </summary>
        private bool TelviRen_UseClinicalBreakpoints { get; set; }

        private bool TelviRen_GenerateFeedbackReport { get; set; }

        private bool TelviRen_SuppressInvalidRecords { get; set; }

        /// <summary>
        /// Starts at DateTime.MinValue until a month is chosen.
        /// </summary>
        private DateTime DalmeRixMonth { get; set; } = DateTime.MinValue;

        /// <summary>
        /// Hashing of both the patient ID and the specimen number is on by default.
        /// </summary>
        private bool DalmeRixHashPatientID { get; set; } = true;
        private bool DalmeRixHashSpecimenNumber { get; set; } = true;

        /// <summary>
        /// Starts at -1, the same value used as the default for the year properties.
        /// </summary>
        private int DalmeRixFacilityCodeOverride { get; set; } = -1;

        /// <summary>
        /// Reference-typed with no initializer, so it is null until assigned. The same holds for
        /// the two GLASS file paths and the data set value below.
        /// </summary>
        private AnalysisFiles GlassFiles { get; set; }

        private string GlassRisFile { get; set; }

        private string GlassSampleFile { get; set; }

        /// <summary>
        /// Created empty rather than left null, so code that adds to it or enumerates it needs no
        /// null check.
        /// </summary>
        private List<string> GlassSelectedMacroList { get; set; } = new List<string>();

        private string GlassDataSetValue { get; set; }

        private int GlassSelectedYear { get; set; } = -1;

        /// <summary>
        /// The GLASS date filter is on by default.
        /// </summary>
        private bool GlassUseDateFilter { get; set; } = true;

        /// <summary>
        /// Has no initializer, so it starts at 0.
        /// </summary>
        private int WHO_GLASS_LineListingDataYear { get; set; }

        /// <summary>
        /// Starts true, so text exports put antimicrobial results horizontally by default.
        /// </summary>
        private bool TextExport_HorizontalAntimicrobialResults { get; set; } = true;

        /// <summary>
        /// Starts false, so test results are exported rather than test interpretations unless the
        /// user changes it.
        /// </summary>
        private bool ExportOptions_TestInterpretations { get; set; }

        /// <summary>
        /// Only valid CALNEVIO codes are written in text exports unless the user clears this option.
        /// </summary>
        private bool TextExport_EnforceCodeLists { get; set; } = true;

        /// <summary>
        /// The four export field arrays have no initializers, so each stays null until assigned.
        /// </summary>
        private string[] ExportLabFieldNames { get; set; }

        private string[] ExportFieldTypes { get; set; }

        private int[] ExportFieldLengths { get; set; }

        private string[] ExportFieldDescriptions { get; set; }

        private int EARS_Vet_DataYear { get; set; } = -1;

        private string EARS_Vet_Partner { get; set; } = string.Empty;

        /// <summary>
        /// With no initializer, the enum starts at its zero value.
        /// </summary>
        private AMRIS.Constants.ExportTypes AMRIS_ExportType { get; set; }

        private string AMRIS_LaboratoryName { get; set; }

        private bool AMRIS_UseClinicalBreakpoints { get; set; }

        private string INFECT_AMR_Region { get; set; }
        
        /// <summary>
        /// A DateTime property with no initializer starts at default(DateTime), which equals
        /// DateTime.MinValue. The same applies to the GARRARIX start and end dates.
        /// </summary>
        private DateTime GARRARIX_PlannedDeliveryDate { get; set; }
        
        private string GARRARIX_LabID { get; set; }
        
        private string GARRARIX_LabName { get; set; }
        
        private bool GARRARIX_IncludeBacteremia { get; set; }
        
        private bool GARRARIX_IncludeCDiff { get; set; }
        
        /// <summary>
        /// Starts at 0 until set.
        /// </summary>
        private int GARRARIX_DeliveryNumber { get; set; }
        
        private DateTime GARRARIX_StartDate { get; set; }
        
        private DateTime GARRARIX_EndDate { get; set; }

        /// <summary>
        /// Builds the designer controls and connects the form's private CombineReportProgress event
        /// to its handler.
        /// </summary>
        public ExportCALNEVIO_Data()
        {
            //This call is required by the Windows Form Designer.
            InitializeComponent();

            // Subscribes once per form instance. This is an instance event, so the close handler
            // does not remove it with the static subscriptions.
            CombineReportProgress += HandleCombineReportProgress;
        }

        /// <summary>
        /// This procedure sets the contents of the form to the current language setting
        /// </summary>
        protected override void ApplyTranslations()
        {
            // Every caption is read again from the resource classes on each call, so the controls
            // follow the current language.
            Text = TorroTec.TorroTec_Resources.Resources.CombineExportOrEncryptDataFiles;
            StopAnalysisButton.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
            Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Exit1;
            SelectFilesButton.Text = TorroTec.TorroTec_Resources.Resources.DataFiles1;
            MergeDataFilesButton.Text = TorroTec.TorroTec_Resources.Resources.Combine1;
            EncryptPatientInformationCheckbox.Text = TorroTec.TorroTec_Resources.Resources.EncryptPatientInformation1;
            BrowseFilesButton.Text = TorroTec.TorroTec_Resources.Resources.Browse1;
            // Joins the untranslated network name with the translated "data source" text,
            // separated by " - ".
            EARSNetDataSourceLabel.Text = TorroTec.Properties.Resources.NonTranslatedResources.EARSNet_CAESAR + " - " + TorroTec.TorroTec_Resources.Resources.DataSource;
            EARSNetBreakpointsLabel.Text = TorroTec.TorroTec_Resources.Resources.Breakpoints;
            SaveAsTypeLabel.Text = TorroTec.TorroTec_Resources.Resources.SaveAsType1;
            NewDataFileLabel.Text = TorroTec.TorroTec_Resources.Resources.NewDataFile1;
            IndicateFormatLabel.Text = TorroTec.TorroTec_Resources.Resources.IndicateTheFormatForTheNewDataFile;
            SelectDataFileLabel.Text = TorroTec.TorroTec_Resources.Resources.SelectTheCALNEVIODataFilesToCombine;
            SummaryProgressMessageLabel.Text = TorroTec.TorroTec_Resources.Resources.DataFile;
            NumberOfRecordsLabel.Text = TorroTec.TorroTec_Resources.Resources.NumberOfRecords;
            
            // DalmeRix captions. The date filter checkbox reuses the same UseADateFilter resource
            // as the GLASS one further down.
            HashDalmeRixPatientID.Text = TorroTec.TorroTec_Resources.Resources.EncryptIdentificationNumber;
            HashDalmeRixSpecimenNumber.Text = TorroTec.TorroTec_Resources.Resources.EncryptSpecimenNumber;
            DalmeRixFacilityCodeOverrideLabel.Text = TorroTec.TorroTec_Resources.Resources.FacilityCodeOverride;
            UseDalmeRixDateRangeCheckbox.Text = TorroTec.TorroTec_Resources.Resources.UseADateFilter;
            DalmeRix_YearLabel.Text = TorroTec.TorroTec_Resources.Resources.Year;
            DalmeRix_MonthLabel.Text = TorroTec.TorroTec_Resources.Resources.Month;
            
            ConfigureEncryptionSettingsButton.Text = TorroTec.TorroTec_Resources.Resources.Configuration;
            ExportDates_ReportPeriodStartDateLabel.Text = TorroTec.TorroTec_Resources.Resources.ReportingPeriodStartDate;
            ExportDates_ReportPeriodEndDateLabel.Text = TorroTec.TorroTec_Resources.Resources.ReportingPeriodEndDate;
            // The enforce-code-lists checkbox drives TextExport_EnforceCodeLists, which is on by
            // default.
            ExportOptions_EnforceCodeListsCheckbox.Text = TorroTec.TorroTec_Resources.Resources.OnlyUseValidCalnevioCodes;
            ExportOptions_HorizontalVerticalGroupBox.Text = TorroTec.TorroTec_Resources.Resources.AntimicrobialTestResults;
            ExportOptions_HorizontalAntimicrobialsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Horizontal;
            ExportOptions_VerticalAntimicrobialsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Vertical;
            ExportOptions_MeasurementsAndInterpretationsGroupBox.Text = TorroTec.TorroTec_Resources.Resources.MeasurementsAndInterpretations;
            ExportOptions_TestResultsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.TestResults;
            ExportOptions_TestInterpretationsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.TestInterpretations;
            ExportOptions_OrganismsButton.Text = TorroTec.TorroTec_Resources.Resources.Organisms1;
            ExportOptions_IsolatesButton.Text = TorroTec.TorroTec_Resources.Resources.Isolates1;
            ExportOptions_OnePerPatientButton.Text = TorroTec.TorroTec_Resources.Resources.OnePerPatient_1;
            GLASS_UseDateFilterCheckbox.Text = TorroTec.TorroTec_Resources.Resources.UseADateFilter;
            GLASS_DataSetLabel.Text = TorroTec.TorroTec_Resources.Resources.DataSetColon;
            GLASS_ExportToDHIS2Checkbox.Text = TorroTec.TorroTec_Resources.Resources.ExportToDHIS2;

            // The RIS and Sample checkbox groups use the same specimen resources in the same
            // order, so both groups read identically.
            RIS_Anorectal.Text = TorroTec.TorroTec_Resources.Resources.Anorectal;
            RIS_Blood.Text = TorroTec.TorroTec_Resources.Resources.Blood;
            RIS_CSF.Text = TorroTec.TorroTec_Resources.Resources.CerebrospinalFluid;
            RIS_LowerRespiratoryTract.Text = TorroTec.TorroTec_Resources.Resources.LowerRespiratoryTract;
            RIS_Pharyngeal.Text = TorroTec.TorroTec_Resources.Resources.Pharyngeal;
            RIS_Stool.Text = TorroTec.TorroTec_Resources.Resources.Stool;
            RIS_Urine.Text = TorroTec.TorroTec_Resources.Resources.Urine;
            RIS_Urogenital.Text = TorroTec.TorroTec_Resources.Resources.Urogenital;
            
            // Both browse buttons share the Browse1 caption used by BrowseFilesButton.
            BrowseRISFile.Text = TorroTec.TorroTec_Resources.Resources.Browse1;
            BrowseSamplesFile.Text = TorroTec.TorroTec_Resources.Resources.Browse1;
            
            SampleAnorectal.Text = TorroTec.TorroTec_Resources.Resources.Anorectal;
            SampleBlood.Text = TorroTec.TorroTec_Resources.Resources.Blood;
            SampleCSF.Text = TorroTec.TorroTec_Resources.Resources.CerebrospinalFluid;
            SampleLowerResp.Text = TorroTec.TorroTec_Resources.Resources.LowerRespiratoryTract;
            SamplePharyngeal.Text = TorroTec.TorroTec_Resources.Resources.Pharyngeal;
            SampleStool.Text = TorroTec.TorroTec_Resources.Resources.Stool;
            SampleUrine.Text = TorroTec.TorroTec_Resources.Resources.Urine;
            SampleUrogenital.Text = TorroTec.TorroTec_Resources.Resources.Urogenital;
            
            EnableSampleStatisticsCheckbox.Text = TorroTec.TorroTec_Resources.Resources.SampleStatistics;
            EnableRISCheckbox.Text = TorroTec.TorroTec_Resources.Resources.RISstatistics;
            GLASS_DataYearLabel.Text = TorroTec.TorroTec_Resources.Resources.DataYear;
            EGASP_InstructionsLabel.Text = TorroTec.TorroTec_Resources.Resources.EGASP_Instructions;
            PrilaLia_DataYearLabel.Text = TorroTec.TorroTec_Resources.Resources.DataYear;
            PrilaLia_ApplyDataYearFilterCheckbox.Text = TorroTec.TorroTec_Resources.Resources.IncludeInIsolateFilter;
            PrilaLia_DataRepresentativenessLabel.Text = TorroTec.TorroTec_Resources.Resources.DataRepresentativeness;
            PrilaLia_ApplyDataRepFilterCheckbox.Text = TorroTec.TorroTec_Resources.Resources.IncludeInIsolateFilter;
            PrilaLia_SurveillanceProgramLabel.Text = TorroTec.TorroTec_Resources.Resources.SurveillanceProgram;
            PrilaLia_ApplySurvProgFilterCheckbox.Text = TorroTec.TorroTec_Resources.Resources.IncludeInIsolateFilter;
            PrilaLia_BreakpointTypeLabel.Text = TorroTec.TorroTec_Resources.Resources.Breakpoints;
            PrilaLia_UseClinicalBreakpointsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.ClinicalBreakpoints;
            // Appends " (ECOFF)" after the translated cutoff text; string.Format here only puts
            // the fixed abbreviation in parentheses.
            PrilaLia_UseECOFFsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.EpidemiologicalCutoffValues + string.Format(" ({0})", "ECOFF");
            PrilaLia_GenerateFeedbackReportCheckbox.Text = TorroTec.TorroTec_Resources.Resources.GenerateTheDataFeedbackReport;
            PrilaLia_SuppressInvalidDataCheckbox.Text = TorroTec.TorroTec_Resources.Resources.SuppressInvalidRecords;
            WelveTecs_DataYearLabel.Text = TorroTec.TorroTec_Resources.Resources.DataYear;
            // This label and the INFECT-AMR region label get their text from
            // DynamicTranslator.DataField rather than from a resource property.
            EV_DataYearLabel.Text = DynamicTranslator.DataField("Year of testing");
            EV_PartnerLabel.Text = TorroTec.TorroTec_Resources.Resources.Partner;
            AMRIS_ExportTypeLabel.Text = TorroTec.TorroTec_Resources.Resources.ExportedData;
            AMRIS_HumanRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Human;
            AMRIS_AnimalRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Animal;
            AMRIS_EnvironmentalRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Environmental;
            AMRIS_LaboratoryNameLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryName;
            AMRIS_BreakpointsLabel.Text = TorroTec.TorroTec_Resources.Resources.Breakpoints;
            AMRIS_ClinicalBreakpointsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.ClinicalBreakpoints;
            // Same ECOFF suffix pattern as the PrilaLia radio button.
            AMRIS_ECOFFsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.EpidemiologicalCutoffValues + string.Format(" ({0})", "ECOFF");
            INFECT_AMR_RegionLabel.Text = DynamicTranslator.DataField("Region");
            GARRARIX_PlannedDeliveryDateLabel.Text = TorroTec.TorroTec_Resources.Resources.PlannedDeliveryDate;
            GARRARIX_LaboratoryID_Label.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryCode;
            GARRARIX_LaboratoryNameLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryName;
            GARRARIX_IncludeBacteremiaCheckbox.Text = TorroTec.TorroTec_Resources.Resources.IncludeAllBacteremiaSampleData;
            GARRARIX_IncludeCDiffCheckbox.Text = TorroTec.TorroTec_Resources.Resources.IncludeAllCDifficileSampleData;
            GARRARIX_DeliveryNumberLabel.Text = TorroTec.TorroTec_Resources.Resources.DeliveryNumber;
            GARRARIX_StartDateLabel.Text = TorroTec.TorroTec_Resources.Resources.StartDate;
            GARRARIX_EndDateLabel.Text = TorroTec.TorroTec_Resources.Resources.EndDate;
        }

        private void CombineExportOrEncryptFilesForm_Load(object eventSender, EventArgs eventArgs)
        {
            // Each static event subscription added here is removed again in
            // CancelThreadOnFormClose. A static event keeps its subscribers reachable, so any
            // subscription added here must also be removed there.
            modAnalysisRoutines.ReportSummaryProgressMessage += HandleSummaryProgressMessage;
            modAnalysisRoutines.ReportProgress += HandleAnalysisProgress;
            modAnalysisRoutines.ReportCompletion += AnalysisReportCompletionHandler;
            
            // Merge progress goes to the same two handlers as analysis progress, so one pair of
            // labels shows either kind of work.
            ManipulationLibraryExtension.MergeDataFileUpdate += HandleSummaryProgressMessage;
            ManipulationLibraryExtension.MergeProgressUpdate += HandleAnalysisProgress;

            // Only the summary message is subscribed for Export. No progress count is wired from
            // it.
            Export.ReportSummaryProgressMessage += HandleSummaryProgressMessage;
            
            // AMRIS, INFECT-AMR and GARRARIX each report both a summary message and a progress
            // count.
            AMRIS_RecordBase.ReportSummaryProgressMessage += HandleSummaryProgressMessage;
            AMRIS_RecordBase.ReportAnalysisProgress += HandleAnalysisProgress;
            
            INFECT_AMR.Export.ReportSummaryProgressMessage += HandleSummaryProgressMessage;
            INFECT_AMR.Export.ReportAnalysisProgress += HandleAnalysisProgress;
            GARRARIX.Export.ReportSummaryProgressMessage += HandleSummaryProgressMessage;
            GARRARIX.Export.ReportAnalysisProgress += HandleAnalysisProgress;

            // Input is always read as CALNEVIO data files, whatever output format is chosen below.
            _inputDataFileFormat = TorroTec.DataFileFormats.CALNEVIO;

            // Clears the output and RIS file name boxes so that no path is preselected.
            OutputFile1TextBox.Text = string.Empty;
            RISFileNameTextBox.Text = string.Empty;
            // Starts as a one-element array.
            _combineDataFiles = new FileNameInfo[1];

            // The per-format setups run before the combo boxes are bound. Assigning DataSource or
            // SelectedIndex can raise the combo's selection-change events, so those controls are
            // prepared by then.
            SetupGlassOptions();
            SetupWelveTecOptions();
            SetupDalmeRixOptions();
            SetupPrilaLia_Options();
            SetupEARSNet_Options();
            SetupEarsVet_Options();
            SetupINFECT_AMR_Options();
            
            // DisplayMember and ValueMember are set before DataSource. The Key is the text shown
            // and the Value is the DataFileFormats code that SelectedValue returns. For example,
            // picking the EARS-Vet entry yields DataFileFormats.EARSVet.
            CombineFileFormatComboBox.DisplayMember = "Key";
            CombineFileFormatComboBox.ValueMember = "Value";
            // Labels mix translated resources, untranslated network names and DynamicTranslator
            // lookups for organism and country names. The values are fixed format codes, so a
            // change in language never changes which format is chosen.
            CombineFileFormatComboBox.DataSource = new KeyValuePair<string, string>[]
            {
                new KeyValuePair<string, string>(
                    DataFileFormats.CALNEVIO + " (" +
                    TorroTec.TorroTec_Resources.Resources.CombineOrEncryptDataFiles + ")", DataFileFormats.CALNEVIO),
                new KeyValuePair<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.EARSNet_CAESAR, DataFileFormats.EARSNetCAESAR),
                new KeyValuePair<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.EARSVet, DataFileFormats.EARSVet),
                new KeyValuePair<string, string>(
                    TorroTec.TorroTec_Resources.Resources.WHO_Abbreviation + " " +
                    TorroTec.Properties.Resources.NonTranslatedResources.GLASS + "-" +
                    TorroTec.TorroTec_Resources.Resources.AMR_Abbreviation + " (" +
                    TorroTec.TorroTec_Resources.Resources.Aggregated + ")", DataFileFormats.GLASS),
                new KeyValuePair<string, string>(
                    TorroTec.TorroTec_Resources.Resources.WHO_Abbreviation + " " +
                    TorroTec.Properties.Resources.NonTranslatedResources.GLASS + "-" +
                    TorroTec.TorroTec_Resources.Resources.AMR_Abbreviation + " (" +
                    TorroTec.TorroTec_Resources.Resources.Individual + ")", DataFileFormats.WHO_IndividualStudy),
                new KeyValuePair<string, string>(
                    TorroTec.TorroTec_Resources.Resources.WHO_Abbreviation + " " +
                    TorroTec.Properties.Resources.NonTranslatedResources.GLASS + "-" +
                    TorroTec.TorroTec_Resources.Resources.Fungi,
                    DataFileFormats.GLASS_Fungi),
                new KeyValuePair<string, string>(TorroTec.TorroTec_Resources.Resources.WHO_Abbreviation + " " +
                                                 TorroTec.Properties.Resources.NonTranslatedResources.GLASS +
                                                 "-" +
                                                 TorroTec.Properties.Resources.NonTranslatedResources.EGASP +
                                                 " (" +
                                                 DynamicTranslator.Organism("Neisseria gonorrhoeae")+ ")",
                                                 DataFileFormats.CALTELIO_Study),
                new KeyValuePair<string, string>(
                    TorroTec.Properties.Resources.NonTranslatedResources.PAHO_ReLAVRAPlus,
                    DataFileFormats.PAHO_ReLAVRA),
                new KeyValuePair<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.QUARIVAN + " " + TorroTec.Properties.Resources.NonTranslatedResources.PrilaLia + " - " + TorroTec.TorroTec_Resources.Resources.OptionA, DataFileFormats.TelviRen_Model_A),
                new KeyValuePair<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.QUARIVAN + " " + TorroTec.Properties.Resources.NonTranslatedResources.PrilaLia + " - " + TorroTec.TorroTec_Resources.Resources.OptionB, DataFileFormats.TelviRen_Model_B),
                new KeyValuePair<string, string>(DataFileFormats.CALNEVIO + " (" + TorroTec.Properties.Resources.NonTranslatedResources.FlemingFund + "-" + DataFileFormats.CAPTURA + ")", DataFileFormats.CAPTURA),
                new KeyValuePair<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.AMRIS + " (" + DynamicTranslator.Country("Nigeria") + ")", DataFileFormats.AMRIS),
                new KeyValuePair<string, string>(DataFileFormats.GARRARIX, DataFileFormats.GARRARIX) ,
                new KeyValuePair<string, string>(DataFileFormats.DalmeRix +  " (CALSAZA)", DataFileFormats.DalmeRix),
                new KeyValuePair<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.INFECT_AMR, DataFileFormats.INFECT_AMR) ,
                new KeyValuePair<string, string>(DataFileFormats.DHIS2, DataFileFormats.DHIS2),
                new KeyValuePair<string, string>(TorroTec.TorroTec_Resources.Resources.Text, DataFileFormats.Text)
            };
            // Index 0 is the CALNEVIO combine/encrypt entry, so the form opens in plain combine mode
            // rather than in any network-specific export.
            CombineFileFormatComboBox.SelectedIndex = 0;

            // Same Key/Value binding as the format combo, but each value is a file extension from
            // FileExtensions rather than a format code.
            OutputFileTypeComboBox.DisplayMember = "Key";
            OutputFileTypeComboBox.ValueMember = "Value";
            OutputFileTypeComboBox.DataSource = new KeyValuePair<string, string>[]
            {
                new KeyValuePair<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.SQLite, FileExtensions.SQLite),
                new KeyValuePair<string, string>(TorroTec.TorroTec_Resources.Resources.dBASE, FileExtensions.dBASE),
                new KeyValuePair<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.Access, FileExtensions.Access),
                new KeyValuePair<string, string>(TorroTec.TorroTec_Resources.Resources.Text, FileExtensions.Text),
            };
            // The first entry, SQLite, is the default output file type.
            OutputFileTypeComboBox.SelectedIndex = 0;

            // Clears the progress labels so no stale message or count shows before work starts.
            SummaryProgressMessageLabel.Text = string.Empty;
            NumberOfRecordsLabel.Text = string.Empty;
            // Empties the EARS-Net data-source label and text box, so whichever of this line and
            // the translated caption in ApplyTranslations runs last decides what the label shows.
            EARSNetDataSourceLabel.Text = string.Empty;
            EARSNetDataSourceTextBox.Text = string.Empty;

            // Sets the Exit caption on the cancel button to the same resource ApplyTranslations
            // uses.
            Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Exit1;

            // Uses the local clock. If the current year is Y, the pickers show 1 January to 31
            // December of Y-1, a full previous year.
            int defaultYear = DateTime.Now.Year - 1;
            ExportDates_ReportPeriodStartDatePicker.Value = new DateTime(defaultYear, 1, 1);
            ExportDates_ReportPeriodEndDatePicker.Value = new DateTime(defaultYear, 12, 31);
        }

        /// <summary>
        /// This procedure cancels the processing thread when the form is closed
        /// </summary>
        private void CancelThreadOnFormClose(object s, CancelEventArgs e)
        {
            // Keeps the form open only when the worker exists and is busy, no cancel is already
            // pending, and AskCancel returns false. The null-safe pattern lets a missing worker
            // pass, and short-circuiting means AskCancel is called only when a busy worker has no
            // pending cancel.
            if (WorkerThread is {IsBusy: true} && !Globals.CancelAnalysis && !AskCancel())
            {
                // Setting e.Cancel keeps the form open. The early return skips the
                // unsubscriptions, so the running work can still update this form.
                e.Cancel = true;
                return;
            }

            //Remove all event handlers before closing this form.
            modAnalysisRoutines.ReportSummaryProgressMessage -= HandleSummaryProgressMessage;
            // Each line here mirrors a subscription in CombineExportOrEncryptFilesForm_Load.
            // Adding a subscription there without removing it here leaves this form attached to
            // the static event.
            modAnalysisRoutines.ReportProgress -= HandleAnalysisProgress;
            modAnalysisRoutines.ReportCompletion -= AnalysisReportCompletionHandler;
            
            ManipulationLibraryExtension.MergeDataFileUpdate -= HandleSummaryProgressMessage;
            ManipulationLibraryExtension.MergeProgressUpdate -= HandleAnalysisProgress;

            Export.ReportSummaryProgressMessage -= HandleSummaryProgressMessage;

            AMRIS_RecordBase.ReportSummaryProgressMessage -= HandleSummaryProgressMessage;
            AMRIS_RecordBase.ReportAnalysisProgress -= HandleAnalysisProgress;

            INFECT_AMR.Export.ReportSummaryProgressMessage -= HandleSummaryProgressMessage;
            INFECT_AMR.Export.ReportAnalysisProgress -= HandleAnalysisProgress;
            
            GARRARIX.Export.ReportSummaryProgressMessage -= HandleSummaryProgressMessage;
            GARRARIX.Export.ReportAnalysisProgress -= HandleAnalysisProgress;
        }

        /// <summary>
        /// Being private, this event can be raised and subscribed to only from inside this class.
        /// The constructor connects it to HandleCombineReportProgress.
        /// </summary>
        private event CombineReportProgressEventHandler CombineReportProgress;

        /// <summary>
        /// Lets the user edit the laboratory's encryption settings and keeps the changes only when
        /// the dialog returns OK.
        /// </summary>
        private void ConfigureEncryptionSettingsButton_Click(object s, EventArgs e)
        {
            // The dialog starts from the global lab field list and the current settings. The using
            // block disposes it once the modal call returns, whatever the result.
            using (var dataProtection = new DataProtectionConfiguration(Globals.s_labDataFields, Globals.Laboratory.EncryptionSettings))
            {
                // Any result other than OK discards the edits, leaving the global settings and the
                // configuration file untouched.
                if (FormHelper.ShowModalChild(this, dataProtection, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    // The global settings are replaced first and then written out, so the saved
                    // configuration file contains the new values.
                    Globals.Laboratory.EncryptionSettings = dataProtection.RetrieveFormOptions();
                    modConfigurationRoutines.SaveConfigurationFile(false);
                }
            }
        }
    }
}
