namespace CALNEVIO
{
	partial class ExportCALNEVIO_Data : global::TorroTec.FormTemplate
	{
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.Label IndicateFormatLabel;
        public System.Windows.Forms.Button StopAnalysisButton;
        public System.Windows.Forms.TextBox EARSNetDataSourceTextBox;
        public System.Windows.Forms.CheckBox EncryptPatientInformationCheckbox;
        public System.Windows.Forms.ComboBox CombineFileFormatComboBox;
        public System.Windows.Forms.Button BrowseFilesButton;
        public System.Windows.Forms.TextBox OutputFile1TextBox;
        public System.Windows.Forms.Label EARSNetDataSourceLabel;
        public System.Windows.Forms.Label SaveAsTypeLabel;
        public System.Windows.Forms.Label NewDataFileLabel;
        public System.Windows.Forms.GroupBox MainOpitonsGroupBox;
        public System.Windows.Forms.ListBox lstInputFiles;
        public System.Windows.Forms.Button SelectFilesButton;
        public System.Windows.Forms.Label SelectDataFileLabel;
        public System.Windows.Forms.GroupBox DataFilesGroupBox;
        public System.Windows.Forms.Button Cancel_Button;
        public System.Windows.Forms.Button MergeDataFilesButton;
        public System.Windows.Forms.Label SummaryProgressMessageLabel;
        public System.Windows.Forms.Label NumberOfRecordsLabel;

        private System.ComponentModel.BackgroundWorker WorkerThread;

		private global::TorroTec.FileNameInfo[] _combineDataFiles;
		private string _combineFileFormat;
		private string _outputFilePath;
		private string _outputFileName;
		private string _inputDataFileFormat;
		private global::TorroTec.DHIS2.Options _glassDhis2Options;
        public System.Windows.Forms.CheckBox HashDalmeRixPatientID;
        public System.Windows.Forms.Button BrowseRISFile;
        internal System.Windows.Forms.TextBox RISFileNameTextBox;
        internal System.Windows.Forms.Panel GlassOptionsPanel;
        internal System.Windows.Forms.CheckBox SampleUrogenital;
        internal System.Windows.Forms.CheckBox RIS_Blood;
        internal System.Windows.Forms.CheckBox RIS_Urogenital;
        internal System.Windows.Forms.CheckBox RIS_Stool;
        internal System.Windows.Forms.CheckBox RIS_Urine;
        internal System.Windows.Forms.CheckBox SampleUrine;
        internal System.Windows.Forms.CheckBox SampleBlood;
        internal System.Windows.Forms.CheckBox SampleStool;
        internal System.Windows.Forms.Label GLASS_DataYearLabel;
        internal System.Windows.Forms.ComboBox DataYear;
        internal System.Windows.Forms.Panel DalmeRix_Panel;
        internal System.Windows.Forms.ComboBox DalmeRix_Year;
        internal System.Windows.Forms.Label DalmeRix_MonthLabel;
        internal System.Windows.Forms.ComboBox DalmeRix_Month;
        internal System.Windows.Forms.Label DalmeRix_YearLabel;
        internal System.Windows.Forms.CheckBox EnableRISCheckbox;
        public System.Windows.Forms.Button BrowseSamplesFile;
        internal System.Windows.Forms.TextBox SamplesFileNameTextBox;
        internal System.Windows.Forms.CheckBox EnableSampleStatisticsCheckbox;
        internal System.Windows.Forms.Panel SamplesPanel;
        internal System.Windows.Forms.Panel RISPanel;
        internal System.Windows.Forms.Label GLASS_DataSetLabel;
        internal System.Windows.Forms.ComboBox GLASSDataSet;
        internal System.Windows.Forms.CheckBox UseDalmeRixDateRangeCheckbox;
        internal System.Windows.Forms.Panel DalmeRix_DatePanel;
        internal System.Windows.Forms.CheckBox HashDalmeRixSpecimenNumber;
        internal System.Windows.Forms.CheckBox GLASS_UseDateFilterCheckbox;
        internal System.Windows.Forms.Button ConfigureEncryptionSettingsButton;
        internal System.Windows.Forms.Panel ExportDatesPanel;
        internal System.Windows.Forms.Label ExportDates_ReportPeriodEndDateLabel;
        internal System.Windows.Forms.Label ExportDates_ReportPeriodStartDateLabel;
        internal System.Windows.Forms.DateTimePicker ExportDates_ReportPeriodEndDatePicker;
        internal System.Windows.Forms.DateTimePicker ExportDates_ReportPeriodStartDatePicker;
        internal System.Windows.Forms.RadioButton ExportOptions_VerticalAntimicrobialsRadioButton;
        internal System.Windows.Forms.RadioButton ExportOptions_HorizontalAntimicrobialsRadioButton;
        internal System.Windows.Forms.RadioButton ExportOptions_TestInterpretationsRadioButton;
        internal System.Windows.Forms.RadioButton ExportOptions_TestResultsRadioButton;
        internal System.Windows.Forms.GroupBox ExportOptions_MeasurementsAndInterpretationsGroupBox;
        internal System.Windows.Forms.GroupBox ExportOptions_HorizontalVerticalGroupBox;
        internal System.Windows.Forms.Button ExportOptions_IsolatesButton;
        internal System.Windows.Forms.Button ExportOptions_OrganismsButton;
        internal System.Windows.Forms.ComboBox OutputFileTypeComboBox;
        internal System.Windows.Forms.CheckBox GLASS_ExportToDHIS2Checkbox;
        internal System.Windows.Forms.Panel ExportOptionsPanel;
        internal System.Windows.Forms.TextBox DalmeRixFacilityCodeOverrideTextBox;
        internal System.Windows.Forms.Label DalmeRixFacilityCodeOverrideLabel;
        internal System.Windows.Forms.CheckBox RIS_CSF;
        internal System.Windows.Forms.CheckBox RIS_Anorectal;
        internal System.Windows.Forms.CheckBox RIS_LowerRespiratoryTract;
        internal System.Windows.Forms.CheckBox RIS_Pharyngeal;
        internal System.Windows.Forms.CheckBox SamplePharyngeal;
        internal System.Windows.Forms.CheckBox SampleLowerResp;
        internal System.Windows.Forms.CheckBox SampleCSF;
        internal System.Windows.Forms.CheckBox SampleAnorectal;
        internal System.Windows.Forms.Panel EGASP_Panel;
        internal System.Windows.Forms.Label EGASP_InstructionsLabel;
        internal System.Windows.Forms.Panel PrilaLia_Panel;
        internal System.Windows.Forms.ComboBox PrilaLia_SurveillanceProgramDropDown;
        internal System.Windows.Forms.Label PrilaLia_SurveillanceProgramLabel;
        internal System.Windows.Forms.ComboBox PrilaLia_DataYear;
        internal System.Windows.Forms.Label PrilaLia_DataYearLabel;
        internal System.Windows.Forms.Label PrilaLia_DataRepresentativenessLabel;
        internal System.Windows.Forms.ComboBox PrilaLia_DataRepresentativenessDropDown;
        internal System.Windows.Forms.Panel WelveTecs_DataYearPanel;
        internal System.Windows.Forms.Label WelveTecs_DataYearLabel;
        internal System.Windows.Forms.ComboBox WelveTecs_DataYearSelection;
        internal System.Windows.Forms.CheckBox PrilaLia_ApplySurvProgFilterCheckbox;
        internal System.Windows.Forms.CheckBox PrilaLia_ApplyDataRepFilterCheckbox;
        internal System.Windows.Forms.CheckBox PrilaLia_ApplyDataYearFilterCheckbox;
        internal System.Windows.Forms.CheckBox ExportOptions_EnforceCodeListsCheckbox;
        internal System.Windows.Forms.Button ExportOptions_OnePerPatientButton;
        internal System.Windows.Forms.Panel EV_Panel;
        internal System.Windows.Forms.Label EV_PartnerLabel;
        internal System.Windows.Forms.ComboBox EV_DataYearComboBox;
        internal System.Windows.Forms.Label EV_DataYearLabel;
        internal System.Windows.Forms.ComboBox EV_PartnerComboBox;
        internal System.Windows.Forms.RadioButton PrilaLia_UseClinicalBreakpointsRadioButton;
        internal System.Windows.Forms.RadioButton PrilaLia_UseECOFFsRadioButton;
        internal System.Windows.Forms.Label PrilaLia_BreakpointTypeLabel;
        internal System.Windows.Forms.Panel AMRIS_OptionsPanel;
        internal System.Windows.Forms.Label AMRIS_LaboratoryNameLabel;
        internal System.Windows.Forms.TextBox AMRIS_LaboratoryNameTextBox;
        internal System.Windows.Forms.Label AMRIS_ExportTypeLabel;
        internal System.Windows.Forms.RadioButton AMRIS_HumanRadioButton;
        internal System.Windows.Forms.RadioButton AMRIS_AnimalRadioButton;
        internal System.Windows.Forms.RadioButton AMRIS_EnvironmentalRadioButton;
        internal System.Windows.Forms.Label AMRIS_BreakpointsLabel;
        internal System.Windows.Forms.Panel AMRIS_ExportTypePanel;
        internal System.Windows.Forms.Panel AMRIS_BreakpointsPanel;
        internal System.Windows.Forms.RadioButton AMRIS_ClinicalBreakpointsRadioButton;
        internal System.Windows.Forms.RadioButton AMRIS_ECOFFsRadioButton;
        internal System.Windows.Forms.CheckBox PrilaLia_GenerateFeedbackReportCheckbox;
        internal System.Windows.Forms.CheckBox PrilaLia_SuppressInvalidDataCheckbox;
        internal System.Windows.Forms.Panel INFECT_AMR_Panel;
        internal System.Windows.Forms.ComboBox INFECT_AMR_RegionComboBox;
        internal System.Windows.Forms.Label INFECT_AMR_RegionLabel;
        internal System.Windows.Forms.ComboBox EARSNetDataYearComboBox;
        internal System.Windows.Forms.Label EARSNetBreakpointsLabel;
        internal System.Windows.Forms.Panel GARRARIX_Panel;
        internal System.Windows.Forms.DateTimePicker GARRARIX_PlannedDeliveryDatePicker;
        internal System.Windows.Forms.Label GARRARIX_PlannedDeliveryDateLabel;
        internal System.Windows.Forms.TextBox GARRARIX_LaboratoryID_Textbox;
        internal System.Windows.Forms.Label GARRARIX_LaboratoryID_Label;
        internal System.Windows.Forms.Label GARRARIX_LaboratoryNameLabel;
        internal System.Windows.Forms.TextBox GARRARIX_LaboratoryNameTextbox;
        internal System.Windows.Forms.CheckBox GARRARIX_IncludeBacteremiaCheckbox;
        internal System.Windows.Forms.NumericUpDown GARRARIX_DeliveryNumber_Picker;
        internal System.Windows.Forms.Label GARRARIX_DeliveryNumberLabel;
        internal System.Windows.Forms.Label GARRARIX_StartDateLabel;
        internal System.Windows.Forms.DateTimePicker GARRARIX_StartDatePicker;
        internal System.Windows.Forms.Label GARRARIX_EndDateLabel;
        internal System.Windows.Forms.DateTimePicker GARRARIX_EndDatePicker;
        internal System.Windows.Forms.CheckBox GARRARIX_IncludeCDiffCheckbox;

        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                if (WorkerThread != null)
                {
                    WorkerThread.Dispose();
                }
            }
            base.Dispose(Disposing);
        }
    }
}
