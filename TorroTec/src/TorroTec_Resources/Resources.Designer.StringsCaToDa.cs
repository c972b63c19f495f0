namespace TorroTec.TorroTec_Resources {
    using System;
    
    
    public partial class Resources {
        
        /// <summary>
        ///   Looks up a localized string similar to Caliper.
        /// </summary>
        public static string Caliper1 {
            get {
                return ResourceManager.GetString("Caliper1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Caliper Used.
        /// </summary>
        public static string CaliperUsed {
            get {
                return ResourceManager.GetString("CaliperUsed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO Antibiotic List.
        /// </summary>
        public static string CALNEVIOAntibioticList {
            get {
                return ResourceManager.GetString("CALNEVIOAntibioticList", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO can be used to study all pathogens, antibiotics and specimen types.
        /// </summary>
        public static string CALNEVIOCanBeUsedToStudyAllPathogensAntibioticsAndSpecimenTypes {
            get {
                return ResourceManager.GetString("CALNEVIOCanBeUsedToStudyAllPathogensAntibioticsAndSpecimenTypes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO cannot include all of the requested fields.
        /// </summary>
        public static string CALNEVIOCannotIncludeAllOfTheRequestedFields {
            get {
                return ResourceManager.GetString("CALNEVIOCannotIncludeAllOfTheRequestedFields", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO Code.
        /// </summary>
        public static string CALNEVIOCode1 {
            get {
                return ResourceManager.GetString("CALNEVIOCode1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO Data.
        /// </summary>
        public static string CALNEVIOData {
            get {
                return ResourceManager.GetString("CALNEVIOData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO Report.
        /// </summary>
        public static string CALNEVIOReport {
            get {
                return ResourceManager.GetString("CALNEVIOReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO will include as many fields as possible.
        /// </summary>
        public static string CALNEVIOWillIncludeAsManyFieldsAsPossible {
            get {
                return ResourceManager.GetString("CALNEVIOWillIncludeAsManyFieldsAsPossible", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO will not change the breakpoints for these antibiotics.
        /// </summary>
        public static string CALNEVIOWillNotChangeTheBreakpointsForTheseAntibiotics {
            get {
                return ResourceManager.GetString("CALNEVIOWillNotChangeTheBreakpointsForTheseAntibiotics", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancel.
        /// </summary>
        public static string Cancel {
            get {
                return ResourceManager.GetString("Cancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancel.
        /// </summary>
        public static string Cancel1 {
            get {
                return ResourceManager.GetString("Cancel1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Carbapenem Resistance.
        /// </summary>
        public static string CarbapenemResistance {
            get {
                return ResourceManager.GetString("CarbapenemResistance", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CDC MPS MRSA Prevention Initiative.
        /// </summary>
        public static string CDCMPSCMRSAPreventionInitiative {
            get {
                return ResourceManager.GetString("CDCMPSCMRSAPreventionInitiative", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cerebrospinal Fluid.
        /// </summary>
        public static string CerebrospinalFluid {
            get {
                return ResourceManager.GetString("CerebrospinalFluid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Changes saved successfully.
        /// </summary>
        public static string ChangesSavedSuccessfully {
            get {
                return ResourceManager.GetString("ChangesSavedSuccessfully", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Characters.
        /// </summary>
        public static string Characters {
            get {
                return ResourceManager.GetString("Characters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Character Set.
        /// </summary>
        public static string CharacterSet {
            get {
                return ResourceManager.GetString("CharacterSet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Check for Updates.
        /// </summary>
        public static string CheckForUpdates {
            get {
                return ResourceManager.GetString("CheckForUpdates", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Choose the antibiotics which you test in your laboratory.
        /// </summary>
        public static string ChooseTheAntibioticsWhichYouTestInYourLaboratory {
            get {
                return ResourceManager.GetString("ChooseTheAntibioticsWhichYouTestInYourLaboratory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Choose the name and format of the original data file.
        /// </summary>
        public static string ChooseTheNameAndFormatOfTheOriginalDataFile {
            get {
                return ResourceManager.GetString("ChooseTheNameAndFormatOfTheOriginalDataFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cleanup Log File Automatically.
        /// </summary>
        public static string CleanupLogFileAutomatically {
            get {
                return ResourceManager.GetString("CleanupLogFileAutomatically", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clear.
        /// </summary>
        public static string Clear1 {
            get {
                return ResourceManager.GetString("Clear1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clear All Criteria.
        /// </summary>
        public static string ClearAllCriteria1 {
            get {
                return ResourceManager.GetString("ClearAllCriteria1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clear List.
        /// </summary>
        public static string ClearList {
            get {
                return ResourceManager.GetString("ClearList", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clear This Criterion.
        /// </summary>
        public static string ClearThisCriterion {
            get {
                return ResourceManager.GetString("ClearThisCriterion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click &apos;=&apos; to match two fields.
        /// </summary>
        public static string ClickEqualToMatchTwoFields {
            get {
                return ResourceManager.GetString("ClickEqualToMatchTwoFields", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click here to download CALNEVIO.
        /// </summary>
        public static string ClickHereToDownloadCALNEVIO {
            get {
                return ResourceManager.GetString("ClickHereToDownloadCALNEVIO", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click on a CALNEVIO data field and on the corresponding field from your data file.
        /// </summary>
        public static string ClickOnAWHONETDataFieldAndOnTheCorrespondingFieldFromYourDataFile {
            get {
                return ResourceManager.GetString("ClickOnAWHONETDataFieldAndOnTheCorrespondingFieldFromYourDataFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click on the organism and the antibiotic for the new breakpoint.
        /// </summary>
        public static string ClickOnTheOrganismAndTheAntibioticForTheNewBreakpoint {
            get {
                return ResourceManager.GetString("ClickOnTheOrganismAndTheAntibioticForTheNewBreakpoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clinical Breakpoints.
        /// </summary>
        public static string ClinicalBreakpoints {
            get {
                return ResourceManager.GetString("ClinicalBreakpoints", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clinical Report.
        /// </summary>
        public static string ClinicalReport {
            get {
                return ResourceManager.GetString("ClinicalReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clinical Report Font.
        /// </summary>
        public static string ClinicalReportFont {
            get {
                return ResourceManager.GetString("ClinicalReportFont", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clinical Report Message.
        /// </summary>
        public static string ClinicalReportMessage {
            get {
                return ResourceManager.GetString("ClinicalReportMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clinical Reports.
        /// </summary>
        public static string ClinicalReports {
            get {
                return ResourceManager.GetString("ClinicalReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Close.
        /// </summary>
        public static string Close1 {
            get {
                return ResourceManager.GetString("Close1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster Alerts.
        /// </summary>
        public static string ClusterAlerts {
            get {
                return ResourceManager.GetString("ClusterAlerts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster Code.
        /// </summary>
        public static string ClusterCode {
            get {
                return ResourceManager.GetString("ClusterCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster Dates.
        /// </summary>
        public static string ClusterDates {
            get {
                return ResourceManager.GetString("ClusterDates", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster Description.
        /// </summary>
        public static string ClusterDescription {
            get {
                return ResourceManager.GetString("ClusterDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster Detection.
        /// </summary>
        public static string ClusterDetection {
            get {
                return ResourceManager.GetString("ClusterDetection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster End Date.
        /// </summary>
        public static string ClusterEndDate {
            get {
                return ResourceManager.GetString("ClusterEndDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster Number.
        /// </summary>
        public static string ClusterNumber {
            get {
                return ResourceManager.GetString("ClusterNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster Start Date.
        /// </summary>
        public static string ClusterStartDate {
            get {
                return ResourceManager.GetString("ClusterStartDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Code.
        /// </summary>
        public static string Code {
            get {
                return ResourceManager.GetString("Code", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Code definitions not found: antibiotics.
        /// </summary>
        public static string CodedefinitionsNotfoundAntibiotics {
            get {
                return ResourceManager.GetString("CodedefinitionsNotfoundAntibiotics", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Code Dictionaries.
        /// </summary>
        public static string CodeDictionaries {
            get {
                return ResourceManager.GetString("CodeDictionaries", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Code Dictionary.
        /// </summary>
        public static string CodeDictionary {
            get {
                return ResourceManager.GetString("CodeDictionary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Code Dictionary.
        /// </summary>
        public static string Codedictionary1 {
            get {
                return ResourceManager.GetString("Codedictionary1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Code Groups.
        /// </summary>
        public static string CodeGroups {
            get {
                return ResourceManager.GetString("CodeGroups", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Code List.
        /// </summary>
        public static string CodeList1 {
            get {
                return ResourceManager.GetString("CodeList1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Codes.
        /// </summary>
        public static string Codes {
            get {
                return ResourceManager.GetString("Codes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Codes and Dates.
        /// </summary>
        public static string CodesAndDates {
            get {
                return ResourceManager.GetString("CodesAndDates", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Column Index.
        /// </summary>
        public static string ColumnIndex {
            get {
                return ResourceManager.GetString("ColumnIndex", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Columns.
        /// </summary>
        public static string Columns {
            get {
                return ResourceManager.GetString("Columns", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Combine.
        /// </summary>
        public static string Combine1 {
            get {
                return ResourceManager.GetString("Combine1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Combine Export or Encrypt Data Files.
        /// </summary>
        public static string CombineExportOrEncryptDataFiles {
            get {
                return ResourceManager.GetString("CombineExportOrEncryptDataFiles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Combine or Encrypt Data Files.
        /// </summary>
        public static string CombineOrEncryptDataFiles {
            get {
                return ResourceManager.GetString("CombineOrEncryptDataFiles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Comma Delimited.
        /// </summary>
        public static string CommaDelimited {
            get {
                return ResourceManager.GetString("CommaDelimited", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Common Commensals.
        /// </summary>
        public static string CommonCommensals {
            get {
                return ResourceManager.GetString("CommonCommensals", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Community Origin.
        /// </summary>
        public static string CommunityOrigin {
            get {
                return ResourceManager.GetString("CommunityOrigin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Compare Dictionaries.
        /// </summary>
        public static string CompareDictionaries {
            get {
                return ResourceManager.GetString("CompareDictionaries", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Compare the breakpoints defined by CALNEVIO to the breakpoints used in your laboratory.
        /// </summary>
        public static string CompareTheBreakpointsDefinedByCALNEVIOToTheBreakpointsUsedInYourLaboratory {
            get {
                return ResourceManager.GetString("CompareTheBreakpointsDefinedByCALNEVIOToTheBreakpointsUsedInYourLaboratory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Completeness and Validity of Data Entry.
        /// </summary>
        public static string CompletenessAndValidityOfDataEntry {
            get {
                return ResourceManager.GetString("CompletenessAndValidityOfDataEntry", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to COM Port Number.
        /// </summary>
        public static string ComPortNumber {
            get {
                return ResourceManager.GetString("ComPortNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Conditional Antibiotic Reporting.
        /// </summary>
        public static string ConditionalAntibioticReporting {
            get {
                return ResourceManager.GetString("ConditionalAntibioticReporting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configuration.
        /// </summary>
        public static string Configuration {
            get {
                return ResourceManager.GetString("Configuration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configuration File.
        /// </summary>
        public static string ConfigurationFile {
            get {
                return ResourceManager.GetString("ConfigurationFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configuration File Upgrade.
        /// </summary>
        public static string ConfigurationFileUpgrade {
            get {
                return ResourceManager.GetString("ConfigurationFileUpgrade", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configuration Problem.
        /// </summary>
        public static string ConfigurationProblem {
            get {
                return ResourceManager.GetString("ConfigurationProblem", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configure Antibiotics.
        /// </summary>
        public static string ConfigureAntibiotics {
            get {
                return ResourceManager.GetString("ConfigureAntibiotics", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Confirm.
        /// </summary>
        public static string Confirm {
            get {
                return ResourceManager.GetString("Confirm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Confirm that this is not a laboratory error.
        /// </summary>
        public static string ConfirmThatThisIsNotALaboratoryError {
            get {
                return ResourceManager.GetString("ConfirmThatThisIsNotALaboratoryError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consider All Antibiotics.
        /// </summary>
        public static string ConsiderAllAntibiotics {
            get {
                return ResourceManager.GetString("ConsiderAllAntibiotics", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consider both major and minor differences in interpretation.
        /// </summary>
        public static string ConsiderBothMajorAndMinorDifferencesInInterpretation {
            get {
                return ResourceManager.GetString("ConsiderBothMajorAndMinorDifferencesInInterpretation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consider only major differences in interpretation (R/S).
        /// </summary>
        public static string ConsiderOnlyMajorDifferencesInInterpretationRS {
            get {
                return ResourceManager.GetString("ConsiderOnlyMajorDifferencesInInterpretationRS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consider Resistance Phenotype.
        /// </summary>
        public static string ConsiderResistancePhenotype {
            get {
                return ResourceManager.GetString("ConsiderResistancePhenotype", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consider Time Interval.
        /// </summary>
        public static string ConsiderTimeInterval {
            get {
                return ResourceManager.GetString("ConsiderTimeInterval", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consistency Details.
        /// </summary>
        public static string ConsistencyDetails {
            get {
                return ResourceManager.GetString("ConsistencyDetails", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consistency Summary.
        /// </summary>
        public static string ConsistencySummary {
            get {
                return ResourceManager.GetString("ConsistencySummary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Continue.
        /// </summary>
        public static string Continue1 {
            get {
                return ResourceManager.GetString("Continue1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Continue search?.
        /// </summary>
        public static string ContinueSearch_Question {
            get {
                return ResourceManager.GetString("ContinueSearch_Question", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Continue with Data Entry.
        /// </summary>
        public static string ContinueWithDataEntry1 {
            get {
                return ResourceManager.GetString("ContinueWithDataEntry1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Copy.
        /// </summary>
        public static string Copy {
            get {
                return ResourceManager.GetString("Copy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Copy.
        /// </summary>
        public static string Copy1 {
            get {
                return ResourceManager.GetString("Copy1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Copy Graph.
        /// </summary>
        public static string CopyGraph {
            get {
                return ResourceManager.GetString("CopyGraph", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Copy Laboratory.
        /// </summary>
        public static string CopyLaboratory {
            get {
                return ResourceManager.GetString("CopyLaboratory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Copyright.
        /// </summary>
        public static string Copyright {
            get {
                return ResourceManager.GetString("Copyright", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Copy Table.
        /// </summary>
        public static string CopyTable {
            get {
                return ResourceManager.GetString("CopyTable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Coryneform Bacteria.
        /// </summary>
        public static string CoryneformBacteria {
            get {
                return ResourceManager.GetString("CoryneformBacteria", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Countries.
        /// </summary>
        public static string Countries1 {
            get {
                return ResourceManager.GetString("Countries1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Country.
        /// </summary>
        public static string Country {
            get {
                return ResourceManager.GetString("Country", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Country Code.
        /// </summary>
        public static string CountryCode {
            get {
                return ResourceManager.GetString("CountryCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create a laboratory from a data file.
        /// </summary>
        public static string CreateALaboratoryFromADataFile {
            get {
                return ResourceManager.GetString("CreateALaboratoryFromADataFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create a New CALNEVIO Elretia Lab.
        /// </summary>
        public static string CreateANewCALNEVIOElretiaLab {
            get {
                return ResourceManager.GetString("CreateANewCALNEVIOElretiaLab", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create a new CalteLio laboratory.
        /// </summary>
        public static string CreateANewCalteLioLaboratory {
            get {
                return ResourceManager.GetString("CreateANewCalteLioLaboratory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create a new EARS-Net/CAESAR laboratory.
        /// </summary>
        public static string CreateANewEARSNetCAESARLaboratory {
            get {
                return ResourceManager.GetString("CreateANewEARSNetCAESARLaboratory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create a New Folder.
        /// </summary>
        public static string CreateANewFolder {
            get {
                return ResourceManager.GetString("CreateANewFolder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create a New GLASS Laboratory.
        /// </summary>
        public static string CreateANewGlassLaboratory {
            get {
                return ResourceManager.GetString("CreateANewGlassLaboratory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create a new WHO blood culture study laboratory.
        /// </summary>
        public static string CreateANewWhoBloodCultureStudyLaboratory {
            get {
                return ResourceManager.GetString("CreateANewWhoBloodCultureStudyLaboratory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create Dictionary.
        /// </summary>
        public static string CreateDictionary {
            get {
                return ResourceManager.GetString("CreateDictionary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Creating Output File.
        /// </summary>
        public static string CreatingOutputFile {
            get {
                return ResourceManager.GetString("CreatingOutputFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Creating the Document Template.
        /// </summary>
        public static string CreatingTheDocumentTemplate {
            get {
                return ResourceManager.GetString("CreatingTheDocumentTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Current Version.
        /// </summary>
        public static string CurrentVersion {
            get {
                return ResourceManager.GetString("CurrentVersion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CUSUM Medium.
        /// </summary>
        public static string CusumMedium {
            get {
                return ResourceManager.GetString("CusumMedium", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CUSUM Mild.
        /// </summary>
        public static string CusumMild {
            get {
                return ResourceManager.GetString("CusumMild", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CUSUM Ultra.
        /// </summary>
        public static string CusumUltra {
            get {
                return ResourceManager.GetString("CusumUltra", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data.
        /// </summary>
        public static string Data {
            get {
                return ResourceManager.GetString("Data", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Alerts.
        /// </summary>
        public static string DataAlerts {
            get {
                return ResourceManager.GetString("DataAlerts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Analysis.
        /// </summary>
        public static string DataAnalysis {
            get {
                return ResourceManager.GetString("DataAnalysis", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Bits.
        /// </summary>
        public static string DataBits {
            get {
                return ResourceManager.GetString("DataBits", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Check and Monitoring Report.
        /// </summary>
        public static string DataCheckAndMonitoringReport {
            get {
                return ResourceManager.GetString("DataCheckAndMonitoringReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Codes.
        /// </summary>
        public static string DataCodes {
            get {
                return ResourceManager.GetString("DataCodes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Entry.
        /// </summary>
        public static string DataEntry {
            get {
                return ResourceManager.GetString("DataEntry", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Field.
        /// </summary>
        public static string DataField {
            get {
                return ResourceManager.GetString("DataField", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Fields.
        /// </summary>
        public static string DataFields {
            get {
                return ResourceManager.GetString("DataFields", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Fields.
        /// </summary>
        public static string DataFields1 {
            get {
                return ResourceManager.GetString("DataFields1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Fields in the Original File.
        /// </summary>
        public static string DataFieldsInTheoriginalFile1 {
            get {
                return ResourceManager.GetString("DataFieldsInTheoriginalFile1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Fields New File.
        /// </summary>
        public static string DataFieldsNewFile1 {
            get {
                return ResourceManager.GetString("DataFieldsNewFile1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data File.
        /// </summary>
        public static string DataFile {
            get {
                return ResourceManager.GetString("DataFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data File Configuration.
        /// </summary>
        public static string DataFileConfiguration {
            get {
                return ResourceManager.GetString("DataFileConfiguration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Files.
        /// </summary>
        public static string DataFiles {
            get {
                return ResourceManager.GetString("DataFiles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Files.
        /// </summary>
        public static string DataFiles1 {
            get {
                return ResourceManager.GetString("DataFiles1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data File Structure.
        /// </summary>
        public static string DataFileStructure {
            get {
                return ResourceManager.GetString("DataFileStructure", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Filter.
        /// </summary>
        public static string DataFilter {
            get {
                return ResourceManager.GetString("DataFilter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Protection.
        /// </summary>
        public static string DataProtection {
            get {
                return ResourceManager.GetString("DataProtection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Representativeness.
        /// </summary>
        public static string DataRepresentativeness {
            get {
                return ResourceManager.GetString("DataRepresentativeness", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Set:.
        /// </summary>
        public static string DataSetColon {
            get {
                return ResourceManager.GetString("DataSetColon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Source.
        /// </summary>
        public static string DataSource {
            get {
                return ResourceManager.GetString("DataSource", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Data Type.
        /// </summary>
        public static string DataType {
            get {
                return ResourceManager.GetString("DataType", resourceCulture);
            }
        }
    }
}
