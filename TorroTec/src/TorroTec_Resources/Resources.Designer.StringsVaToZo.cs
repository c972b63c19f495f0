namespace TorroTec.TorroTec_Resources {
    using System;
    
    
    public partial class Resources {
        
        /// <summary>
        ///   Looks up a localized string similar to Validation Details.
        /// </summary>
        public static string ValidationDetails {
            get {
                return ResourceManager.GetString("ValidationDetails", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Validation Report.
        /// </summary>
        public static string ValidationReport {
            get {
                return ResourceManager.GetString("ValidationReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Validation Summary.
        /// </summary>
        public static string ValidationSummary {
            get {
                return ResourceManager.GetString("ValidationSummary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Variable Antibiotic Sequence.
        /// </summary>
        public static string VariableAntibioticSequence {
            get {
                return ResourceManager.GetString("VariableAntibioticSequence", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Verbose SaTScan Log.
        /// </summary>
        public static string VerboseSaTScanLog {
            get {
                return ResourceManager.GetString("VerboseSaTScanLog", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Vertical.
        /// </summary>
        public static string Vertical {
            get {
                return ResourceManager.GetString("Vertical", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Vertical Bar.
        /// </summary>
        public static string VerticalBar {
            get {
                return ResourceManager.GetString("VerticalBar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to View Codes.
        /// </summary>
        public static string ViewCodes1 {
            get {
                return ResourceManager.GetString("ViewCodes1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to View Database.
        /// </summary>
        public static string ViewDatabase1 {
            get {
                return ResourceManager.GetString("ViewDatabase1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to View Dictionary.
        /// </summary>
        public static string ViewDictionary1 {
            get {
                return ResourceManager.GetString("ViewDictionary1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to View Message File.
        /// </summary>
        public static string ViewMessageFile1 {
            get {
                return ResourceManager.GetString("ViewMessageFile1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Warning.
        /// </summary>
        public static string Warning {
            get {
                return ResourceManager.GetString("Warning", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Website.
        /// </summary>
        public static string Website {
            get {
                return ResourceManager.GetString("Website", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to We cannot find the requested sheet name in the Microsoft Excel file.
        /// </summary>
        public static string WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile {
            get {
                return ResourceManager.GetString("WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to We do not recommend that you suppress these results until.
        /// </summary>
        public static string WeDoNotRecommendThatYouSuppressTheseResultsUntil {
            get {
                return ResourceManager.GetString("WeDoNotRecommendThatYouSuppressTheseResultsUntil", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Week.
        /// </summary>
        public static string Week {
            get {
                return ResourceManager.GetString("Week", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Weeks.
        /// </summary>
        public static string Weeks {
            get {
                return ResourceManager.GetString("Weeks", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to What codes are used for each test method?.
        /// </summary>
        public static string WhatCodesAreUsedForEachTestMethod {
            get {
                return ResourceManager.GetString("WhatCodesAreUsedForEachTestMethod", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to What do you want to do?.
        /// </summary>
        public static string WhatDoYouWantToDo {
            get {
                return ResourceManager.GetString("WhatDoYouWantToDo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to What information do you want to save?.
        /// </summary>
        public static string WhatInformationDoYouWantToSave {
            get {
                return ResourceManager.GetString("WhatInformationDoYouWantToSave", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to What is the name of the new profile?.
        /// </summary>
        public static string WhatIsTheNameOfTheNewProfile {
            get {
                return ResourceManager.GetString("WhatIsTheNameOfTheNewProfile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to What is the name of the new report?.
        /// </summary>
        public static string WhatIsTheNameOfTheNewReport {
            get {
                return ResourceManager.GetString("WhatIsTheNameOfTheNewReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to What is your country code?.
        /// </summary>
        public static string WhatIsYourCountryCode {
            get {
                return ResourceManager.GetString("WhatIsYourCountryCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to What is your lab code?.
        /// </summary>
        public static string WhatIsYourLabCode {
            get {
                return ResourceManager.GetString("WhatIsYourLabCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Which configuration would you like to create?.
        /// </summary>
        public static string WhichConfigurationWouldYouLikeToCreate {
            get {
                return ResourceManager.GetString("WhichConfigurationWouldYouLikeToCreate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to WHO.
        /// </summary>
        public static string WHO_Abbreviation {
            get {
                return ResourceManager.GetString("WHO_Abbreviation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to WHO GLASS E. coli Tricycle Project.
        /// </summary>
        public static string WHO_GLASS_Ecoli_TriCycle_Project {
            get {
                return ResourceManager.GetString("WHO_GLASS_Ecoli_TriCycle_Project", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to WHO Collaborating Centre for the Surveillance of Antimicrobial Resistance.
        /// </summary>
        public static string WHOCollaboratingCentreForTheSurveillanceOfAntimicrobialResistance {
            get {
                return ResourceManager.GetString("WHOCollaboratingCentreForTheSurveillanceOfAntimicrobialResistance", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to WHO Global Antimicrobial Resistance Surveillance System (GLASS).
        /// </summary>
        public static string WhoGlobalAntimicrobialResistanceSurveillanceSystemGLASS {
            get {
                return ResourceManager.GetString("WhoGlobalAntimicrobialResistanceSurveillanceSystemGLASS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CALNEVIO dBASE.
        /// </summary>
        public static string WHONETdBASE {
            get {
                return ResourceManager.GetString("WHONETdBASE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Wild Type.
        /// </summary>
        public static string WildType {
            get {
                return ResourceManager.GetString("WildType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to With Test Interpretations.
        /// </summary>
        public static string WithTestInterpretations {
            get {
                return ResourceManager.GetString("WithTestInterpretations", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to World Health Organization.
        /// </summary>
        public static string WorldHealthOrganization {
            get {
                return ResourceManager.GetString("WorldHealthOrganization", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Would you like to install the update now?.
        /// </summary>
        public static string WouldYouLikeToInstallTheUpdateNow {
            get {
                return ResourceManager.GetString("WouldYouLikeToInstallTheUpdateNow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to WT.
        /// </summary>
        public static string WT {
            get {
                return ResourceManager.GetString("WT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to X.
        /// </summary>
        public static string X {
            get {
                return ResourceManager.GetString("X", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to X Axis.
        /// </summary>
        public static string XAxis {
            get {
                return ResourceManager.GetString("XAxis", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to X Axis Title.
        /// </summary>
        public static string XAxisTitle {
            get {
                return ResourceManager.GetString("XAxisTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Y Axis.
        /// </summary>
        public static string YAxis {
            get {
                return ResourceManager.GetString("YAxis", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Y Axis Range.
        /// </summary>
        public static string YAxisRange {
            get {
                return ResourceManager.GetString("YAxisRange", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Y Axis Title.
        /// </summary>
        public static string YAxisTitle {
            get {
                return ResourceManager.GetString("YAxisTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Year.
        /// </summary>
        public static string Year {
            get {
                return ResourceManager.GetString("Year", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Years.
        /// </summary>
        public static string Years {
            get {
                return ResourceManager.GetString("Years", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Yes.
        /// </summary>
        public static string Yes {
            get {
                return ResourceManager.GetString("Yes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Yes.
        /// </summary>
        public static string Yes1 {
            get {
                return ResourceManager.GetString("Yes1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You can also enter results for quality control strains.
        /// </summary>
        public static string YouCanAlsoEnterResultsForQualityControlStrains {
            get {
                return ResourceManager.GetString("YouCanAlsoEnterResultsForQualityControlStrains", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You can choose data files from one folder or from many folders.
        /// </summary>
        public static string YouCanChooseDataFilesFromOneFolderOrFromManyFolders {
            get {
                return ResourceManager.GetString("YouCanChooseDataFilesFromOneFolderOrFromManyFolders", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You cannot give the same name to both files.
        /// </summary>
        public static string YouCannotGiveTheSameNameToBothFiles {
            get {
                return ResourceManager.GetString("YouCannotGiveTheSameNameToBothFiles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You can use the below options to convert your existing.
        /// </summary>
        public static string YouCanUseTheBelowOptionsToConvertYourExisting {
            get {
                return ResourceManager.GetString("YouCanUseTheBelowOptionsToConvertYourExisting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You defined some new codes.
        /// </summary>
        public static string YouDefinedSomeNewCodes {
            get {
                return ResourceManager.GetString("YouDefinedSomeNewCodes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have entered an invalid character.
        /// </summary>
        public static string YouHaveEnteredAnInvalidCharacter {
            get {
                return ResourceManager.GetString("YouHaveEnteredAnInvalidCharacter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have exceeded the maximum number of profiles.
        /// </summary>
        public static string YouHaveExceededTheMaximumNumberOfProfiles {
            get {
                return ResourceManager.GetString("YouHaveExceededTheMaximumNumberOfProfiles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have exceeded the maximum number of species specific breakpoints.
        /// </summary>
        public static string YouHaveExceededTheMaximumNumberOfSpeciesSpecificBreakpoints {
            get {
                return ResourceManager.GetString("YouHaveExceededTheMaximumNumberOfSpeciesSpecificBreakpoints", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have exceeded the maximum number of user defined drugs.
        /// </summary>
        public static string YouHaveExceededTheMaximumNumberOfUserDefinedDrugs {
            get {
                return ResourceManager.GetString("YouHaveExceededTheMaximumNumberOfUserDefinedDrugs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not entered an analysis to perform.
        /// </summary>
        public static string YouHaveNotEnteredAnAnalysisToPerform {
            get {
                return ResourceManager.GetString("YouHaveNotEnteredAnAnalysisToPerform", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not entered any data files to analyze.
        /// </summary>
        public static string YouHaveNotEnteredAnyDataFilesToAnalyze {
            get {
                return ResourceManager.GetString("YouHaveNotEnteredAnyDataFilesToAnalyze", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not entered any organism or isolate criteria.
        /// </summary>
        public static string YouHaveNotEnteredAnyOrganismOrIsolateCriteria {
            get {
                return ResourceManager.GetString("YouHaveNotEnteredAnyOrganismOrIsolateCriteria", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not entered any organisms to analyze.
        /// </summary>
        public static string YouHaveNotEnteredAnyOrganismsToAnalyze {
            get {
                return ResourceManager.GetString("YouHaveNotEnteredAnyOrganismsToAnalyze", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not entered a valid age.
        /// </summary>
        public static string YouHaveNotEnteredAValidAge {
            get {
                return ResourceManager.GetString("YouHaveNotEnteredAValidAge", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not entered a valid date.
        /// </summary>
        public static string YouHaveNotEnteredAValidDate {
            get {
                return ResourceManager.GetString("YouHaveNotEnteredAValidDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not entered a valid date format.
        /// </summary>
        public static string YouHaveNotEnteredAValidDateFormat {
            get {
                return ResourceManager.GetString("YouHaveNotEnteredAValidDateFormat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not indicated the name of the output file.
        /// </summary>
        public static string YouHaveNotIndicatedTheNameOfTheOutputFile {
            get {
                return ResourceManager.GetString("YouHaveNotIndicatedTheNameOfTheOutputFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not indicated the name of the second output file.
        /// </summary>
        public static string YouHaveNotIndicatedTheNameOfTheSecondOutputFile {
            get {
                return ResourceManager.GetString("YouHaveNotIndicatedTheNameOfTheSecondOutputFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not made any edits.
        /// </summary>
        public static string YouHaveNotMadeAnyEdits {
            get {
                return ResourceManager.GetString("YouHaveNotMadeAnyEdits", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not selected a file configuration.
        /// </summary>
        public static string YouHaveNotSelectedAFileConfiguration {
            get {
                return ResourceManager.GetString("YouHaveNotSelectedAFileConfiguration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not selected any antibiotics.
        /// </summary>
        public static string YouHaveNotSelectedAnyAntibiotics {
            get {
                return ResourceManager.GetString("YouHaveNotSelectedAnyAntibiotics", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not yet selected a code.
        /// </summary>
        public static string YouHaveNotYetSelectedACode {
            get {
                return ResourceManager.GetString("YouHaveNotYetSelectedACode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have not yet selected an antibiotic test method.
        /// </summary>
        public static string YouHaveNotYetSelectedAnAntibioticTestMethod {
            get {
                return ResourceManager.GetString("YouHaveNotYetSelectedAnAntibioticTestMethod", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You have selected the option.
        /// </summary>
        public static string YouHaveSelectedTheOption {
            get {
                return ResourceManager.GetString("YouHaveSelectedTheOption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You may also include additional antibiotics which will appear.
        /// </summary>
        public static string YouMayAlsoIncludeAdditionalAntibioticsWhichWillAppear {
            get {
                return ResourceManager.GetString("YouMayAlsoIncludeAdditionalAntibioticsWhichWillAppear", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You may define a new report or select one of the reports listed below.
        /// </summary>
        public static string YouMayDefineANewReportOrSelectOneOfTheReportsListedBelow {
            get {
                return ResourceManager.GetString("YouMayDefineANewReportOrSelectOneOfTheReportsListedBelow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You may make your selections by double clicking.
        /// </summary>
        public static string YouMayMakeYourSelectionsByDoubleClicking {
            get {
                return ResourceManager.GetString("YouMayMakeYourSelectionsByDoubleClicking", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You may not delete every data field.
        /// </summary>
        public static string YouMayNotDeleteEveryDataField {
            get {
                return ResourceManager.GetString("YouMayNotDeleteEveryDataField", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must add the location data field to this configuration to enable the location editor.
        /// </summary>
        public static string YouMustAddTheLocationDataFieldToThisConfigurationToEnableTheLocationEditor {
            get {
                return ResourceManager.GetString("YouMustAddTheLocationDataFieldToThisConfigurationToEnableTheLocationEditor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must choose an EGASP Excel template file.
        /// </summary>
        public static string YouMustChooseAnEgaspExcelTemplateFile {
            get {
                return ResourceManager.GetString("YouMustChooseAnEgaspExcelTemplateFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must choose a specific column when replacing empty values.
        /// </summary>
        public static string YouMustChooseASpecificColumnWhenReplacingEmptyValues {
            get {
                return ResourceManager.GetString("YouMustChooseASpecificColumnWhenReplacingEmptyValues", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must disable graphs when more than one row variable is selected.
        /// </summary>
        public static string YouMustDisableGraphsWhenMoreThanOneRowVariableIsSelected {
            get {
                return ResourceManager.GetString("YouMustDisableGraphsWhenMoreThanOneRowVariableIsSelected", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must disable graphs when using meta file analyses.
        /// </summary>
        public static string YouMustDisableGraphsWhenUsingMetaFileAnalyses {
            get {
                return ResourceManager.GetString("YouMustDisableGraphsWhenUsingMetaFileAnalyses", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must enable at least one report section.
        /// </summary>
        public static string YouMustEnableAtLeastOneReportSection {
            get {
                return ResourceManager.GetString("YouMustEnableAtLeastOneReportSection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must enter a code between X_1 and X99.
        /// </summary>
        public static string YouMustEnterACodeBetweenX_1AndX99 {
            get {
                return ResourceManager.GetString("YouMustEnterACodeBetweenX_1AndX99", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must enter a country code.
        /// </summary>
        public static string YouMustEnterACountryCode {
            get {
                return ResourceManager.GetString("YouMustEnterACountryCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must enter a laboratory code.
        /// </summary>
        public static string YouMustEnterALaboratoryCode {
            get {
                return ResourceManager.GetString("YouMustEnterALaboratoryCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must enter a laboratory name.
        /// </summary>
        public static string YouMustEnterALaboratoryName {
            get {
                return ResourceManager.GetString("YouMustEnterALaboratoryName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must enter a new name for the profile.
        /// </summary>
        public static string YouMustEnterANewNameForTheProfile {
            get {
                return ResourceManager.GetString("YouMustEnterANewNameForTheProfile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must enter the name of the antibiotic.
        /// </summary>
        public static string YouMustEnterTheNameOfTheAntibiotic {
            get {
                return ResourceManager.GetString("YouMustEnterTheNameOfTheAntibiotic", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must restart CALNEVIO for your changes to be applied.
        /// </summary>
        public static string YouMustRestartCALNEVIOForYourChangesToBeApplied {
            get {
                return ResourceManager.GetString("YouMustRestartCALNEVIOForYourChangesToBeApplied", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must select at least one cluster alerts analysis.
        /// </summary>
        public static string YouMustSelectAtLeastOneClusterAlertsAnalysis {
            get {
                return ResourceManager.GetString("YouMustSelectAtLeastOneClusterAlertsAnalysis", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must select at least one date.
        /// </summary>
        public static string YouMustSelectAtLeastOneDate {
            get {
                return ResourceManager.GetString("YouMustSelectAtLeastOneDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must select at least one of the two options below: time interval or resistance phenotype.
        /// </summary>
        public static string YouMustSelectAtLeastOneOfTheTwoOptionsBelowTimeIntervalOrResistancePhenotype {
            get {
                return ResourceManager.GetString("YouMustSelectAtLeastOneOfTheTwoOptionsBelowTimeIntervalOrResistancePhenotype", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must select at least one sub-option (tables or graphs).
        /// </summary>
        public static string YouMustSelectAtLeastOneSubOptionTablesOrGraphs {
            get {
                return ResourceManager.GetString("YouMustSelectAtLeastOneSubOptionTablesOrGraphs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must select at least one summary statistic.
        /// </summary>
        public static string YouMustSelectAtLeastOneSummaryStatistic {
            get {
                return ResourceManager.GetString("YouMustSelectAtLeastOneSummaryStatistic", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must select more than one organism.
        /// </summary>
        public static string YouMustSelectMoreThanOneOrganism {
            get {
                return ResourceManager.GetString("YouMustSelectMoreThanOneOrganism", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You must update this file to use BacLink.
        /// </summary>
        public static string YouMustUpdateThisFileToUseBacLink2 {
            get {
                return ResourceManager.GetString("YouMustUpdateThisFileToUseBacLink2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Your data fields appear below.
        /// </summary>
        public static string YourDataFieldsAppearBelow {
            get {
                return ResourceManager.GetString("YourDataFieldsAppearBelow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Your document has been sent to the printer.
        /// </summary>
        public static string YourDocumentHasBeenSentToThePrinter {
            get {
                return ResourceManager.GetString("YourDocumentHasBeenSentToThePrinter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Your files exceed the 2 GB file size limit.
        /// </summary>
        public static string YourFilesExceedThe2GBFileSizeLimit {
            get {
                return ResourceManager.GetString("YourFilesExceedThe2GBFileSizeLimit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Your laboratory is up to date.
        /// </summary>
        public static string YourLaboratoryIsUpToDate {
            get {
                return ResourceManager.GetString("YourLaboratoryIsUpToDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You should repeat the analysis using test interpretations.
        /// </summary>
        public static string YouShouldRepeatTheAnalysisUsingTestInterpretations {
            get {
                return ResourceManager.GetString("YouShouldRepeatTheAnalysisUsingTestInterpretations", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You will lose all information saved in the deleted fields.
        /// </summary>
        public static string YouWillLoseAllInformationSavedInTheDeletedFields {
            get {
                return ResourceManager.GetString("YouWillLoseAllInformationSavedInTheDeletedFields", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Zone of Inhibition.
        /// </summary>
        public static string ZoneOfInhibition {
            get {
                return ResourceManager.GetString("ZoneOfInhibition", resourceCulture);
            }
        }
    }
}
