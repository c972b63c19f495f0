namespace TorroTec.TorroTec_Resources {
   using System;
   
   
   /// <summary>
   ///   A strongly-typed resource class, for looking up localized strings, etc.
   /// </summary>
   public partial class Resources {

      /// <summary>
      ///   Looks up a localized string similar to The page you are looking for might have been removed, had its address changed, or is temporarily unavailable..
      /// </summary>
      public static string ThePageYouAreLookingForMightHaveBeenRemoved_HadItsAddressChangedOrIsTemporarilyUnavailable_ {
         get {
            return ResourceManager.GetString("ThePageYouAreLookingForMightHaveBeenRemoved,HadItsAddressChangedOrIsTemporarilyUnavailable.", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The printer is not ready.
      /// </summary>
      public static string ThePrinterIsNotReady {
         get {
            return ResourceManager.GetString("ThePrinterIsNotReady", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The program cannot open the file.
      /// </summary>
      public static string TheProgramCannotOpenTheFile {
         get {
            return ResourceManager.GetString("TheProgramCannotOpenTheFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The program cannot run without the code files.
      /// </summary>
      public static string TheProgramCannotRunWithoutTheCodeFiles {
         get {
            return ResourceManager.GetString("TheProgramCannotRunWithoutTheCodeFiles", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The provided data value was not in the expected range..
      /// </summary>
      public static string TheProvidedDataValueWasNotInTheExpectedRange {
         get {
            return ResourceManager.GetString("TheProvidedDataValueWasNotInTheExpectedRange", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The purpose of this routine is to create copies of your data files which maintain patient confidentiality, ie, for presentation at a conference or submission for publication..
      /// </summary>
      public static string ThePurposeOfThisRoutineIsToCreateCopiesOfYourDataFilesWhichMaintainPatientConfidentiality {
         get {
            return ResourceManager.GetString("ThePurposeOfThisRoutineIsToCreateCopiesOfYourDataFilesWhichMaintainPatientConfidentiality", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Therapy Comment.
      /// </summary>
      public static string TherapyComment {
         get {
            return ResourceManager.GetString("TherapyComment", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There are certain bacterial species that are nearly always resistant, such as Ps. aeruginosa to cotrimoxazole, and therefore antibiotic results may be assumed..
      /// </summary>
      public static string ThereAreCertainBacterialSpeciesThatAreNearlyAlways {
         get {
            return ResourceManager.GetString("ThereAreCertainBacterialSpeciesThatAreNearlyAlways", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There are new antibiotic breakpoints available..
      /// </summary>
      public static string ThereAreNewAntibioticBreakpointsAvailable {
         get {
            return ResourceManager.GetString("ThereAreNewAntibioticBreakpointsAvailable", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There are no isolates to print..
      /// </summary>
      public static string ThereAreNoIsolatesToPrint {
         get {
            return ResourceManager.GetString("ThereAreNoIsolatesToPrint", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There are too many worksheets in this file. Please move your [Patient] or [Specimens] worksheet to the front..
      /// </summary>
      public static string ThereAreTooManySheetsPleaseStartANewFile {
         get {
            return ResourceManager.GetString("ThereAreTooManySheetsPleaseStartANewFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There is an error in the dictionary.
      /// </summary>
      public static string ThereIsAnErrorInTheDictionary {
         get {
            return ResourceManager.GetString("ThereIsAnErrorInTheDictionary", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There is an error in the field definition.
      /// </summary>
      public static string ThereIsAnErrorInTheFieldDefinition {
         get {
            return ResourceManager.GetString("ThereIsAnErrorInTheFieldDefinition", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There is no BacTrack dictionary.
      /// </summary>
      public static string ThereIsNoBacTrackDictionary {
         get {
            return ResourceManager.GetString("ThereIsNoBacTrackDictionary", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The resistance pattern is rare.
      /// </summary>
      public static string TheResistancePatternIsRare {
         get {
            return ResourceManager.GetString("TheResistancePatternIsRare", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The result is out of the QC range.
      /// </summary>
      public static string TheResultIsOutOfTheQCRange {
         get {
            return ResourceManager.GetString("TheResultIsOutOfTheQCRange", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The result is perhaps a laboratory error. Recheck the results..
      /// </summary>
      public static string TheResultIsPerhapsALaboratoryErrorRecheckTheResults {
         get {
            return ResourceManager.GetString("TheResultIsPerhapsALaboratoryErrorRecheckTheResults", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The result should be equal to {0}..
      /// </summary>
      public static string TheResultShouldBeEqualToWhatValue {
         get {
            return ResourceManager.GetString("TheResultShouldBeEqualToWhatValue", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The result should be greater than or equal to {0}..
      /// </summary>
      public static string TheResultShouldBeGreaterThanOrEqualToWhatValue {
         get {
            return ResourceManager.GetString("TheResultShouldBeGreaterThanOrEqualToWhatValue", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The result should be greater than {0}..
      /// </summary>
      public static string TheResultShouldBeGreaterThanWhatValue {
         get {
            return ResourceManager.GetString("TheResultShouldBeGreaterThanWhatValue", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The result should be less than or equal to {0}..
      /// </summary>
      public static string TheResultShouldBeLessThanOrEqualToWhatValue {
         get {
            return ResourceManager.GetString("TheResultShouldBeLessThanOrEqualToWhatValue", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The result should be less than {0}..
      /// </summary>
      public static string TheResultShouldBeLessThanWhatValue {
         get {
            return ResourceManager.GetString("TheResultShouldBeLessThanWhatValue", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There was an error during processing..
      /// </summary>
      public static string ThereWasAnErrorDuringProcessing {
         get {
            return ResourceManager.GetString("ThereWasAnErrorDuringProcessing", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There was an error during the conversion..
      /// </summary>
      public static string ThereWasAnErrorDuringTheConversion {
         get {
            return ResourceManager.GetString("ThereWasAnErrorDuringTheConversion", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There was an error in displaying the results..
      /// </summary>
      public static string ThereWasAnErrorInDisplayingTheResults {
         get {
            return ResourceManager.GetString("ThereWasAnErrorInDisplayingTheResults", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There was a problem creating the archive.
      /// </summary>
      public static string ThereWasAProblemCreatingTheArchive {
         get {
            return ResourceManager.GetString("ThereWasAProblemCreatingTheArchive", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There was a problem downloading the update. Please visit our website..
      /// </summary>
      public static string ThereWasAProblemDownloadingTheUpdatePleaseVisitOurWebsite {
         get {
            return ResourceManager.GetString("ThereWasAProblemDownloadingTheUpdatePleaseVisitOurWebsite", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There was a problem extracting the archive at &quot;{0}&quot;. Please retry. If the problem persists, download and unzip the file manually, or contact support.
      /// </summary>
      public static string ThereWasAProblemExtractingTheArchive {
         get {
            return ResourceManager.GetString("ThereWasAProblemExtractingTheArchive", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There was a problem reading the input data file..
      /// </summary>
      public static string ThereWasAProblemReadingTheInputDataFile {
         get {
            return ResourceManager.GetString("ThereWasAProblemReadingTheInputDataFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There was a problem reading the system settings. Please restart the application..
      /// </summary>
      public static string ThereWasAProblemReadingTheSystemSettingsPleaseRestartTheApplication {
         get {
            return ResourceManager.GetString("ThereWasAProblemReadingTheSystemSettingsPleaseRestartTheApplication", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to There were no antimicrobial interpretation issues discovered..
      /// </summary>
      public static string ThereWereNoAntimicrobialInterpretationIssuesDiscovered {
         get {
            return ResourceManager.GetString("ThereWereNoAntimicrobialInterpretationIssuesDiscovered", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The SaTScan process has timed out.
      /// </summary>
      public static string TheSaTScanProcessHasTimedOut {
         get {
            return ResourceManager.GetString("TheSaTScanProcessHasTimedOut", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to These antibiotics will be added to your antibiotic list: .
      /// </summary>
      public static string TheseAntibioticsWillBeAddedToYourAntibioticList {
         get {
            return ResourceManager.GetString("TheseAntibioticsWillBeAddedToYourAntibioticList", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The selected data file does not have the expected structure.
      /// </summary>
      public static string TheSelectedDataFileDoesNotHaveTheExpectedStructure {
         get {
            return ResourceManager.GetString("TheSelectedDataFileDoesNotHaveTheExpectedStructure", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The Select Laboratory list displays the laboratories assigned to your profile.  The data entry form and background database is configured based on the laboratory file selected..
      /// </summary>
      public static string TheSelectLaboratoryListDisplaysTheLaboratoriesAssignedToYourProfile_TheDataEntryFormAndBackgroundDatabaseIsConfiguredBasedOnTheLaboratoryFileSelected_ {
         get {
            return ResourceManager.GetString("TheSelectLaboratoryListDisplaysTheLaboratoriesAssignedToYourProfile.TheDataEntryFormAndBackgroundD" +
						  "atabaseIsConfiguredBasedOnTheLaboratoryFileSelected.", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to The specimen date is not within the selected data year..
      /// </summary>
      public static string TheSpecimenDateIsNotWithinTheSelectedDataYear {
         get {
            return ResourceManager.GetString("TheSpecimenDateIsNotWithinTheSelectedDataYear", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The specimen date precedes the date of birth. Please double-check the record..
      /// </summary>
      public static string TheSpecimenDatePrecedesTheDateOfBirth {
         get {
            return ResourceManager.GetString("TheSpecimenDatePrecedesTheDateOfBirth", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The system settings have been reset..
      /// </summary>
      public static string TheSystemSettingsHaveBeenReset {
         get {
            return ResourceManager.GetString("TheSystemSettingsHaveBeenReset", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The tables below display antimicrobial susceptibility test results with emphasis on infections&apos; final outcome: resistant, susceptible and intermediate..
      /// </summary>
      public static string TheTablesBelowDisplayAntimicrobialSusceptibilityTestResults {
         get {
            return ResourceManager.GetString("TheTablesBelowDisplayAntimicrobialSusceptibilityTestResults", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The time variable only has one value..
      /// </summary>
      public static string TheTimeVariableOnlyHasOneValue {
         get {
            return ResourceManager.GetString("TheTimeVariableOnlyHasOneValue", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The update was not successful..
      /// </summary>
      public static string TheUpdateWasNotSuccessful {
         get {
            return ResourceManager.GetString("TheUpdateWasNotSuccessful", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The update was successful..
      /// </summary>
      public static string TheUpdateWasSuccessful {
         get {
            return ResourceManager.GetString("TheUpdateWasSuccessful", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The value must be an integer greater than or equal to zero..
      /// </summary>
      public static string TheValueMustBeAnIntegerGreaterThanOrEqualToZero {
         get {
            return ResourceManager.GetString("TheValueMustBeAnIntegerGreaterThanOrEqualToZero", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The value must be a number greater than or equal to zero..
      /// </summary>
      public static string TheValueMustBeANumberGreaterThanOrEqualToZero {
         get {
            return ResourceManager.GetString("TheValueMustBeANumberGreaterThanOrEqualToZero", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The WHO Global Antimicrobial Resistance Surveillance System collects, analyzes and shares data on antimicrobial resistance (AMR) and antimicrobial use (AMU) in humans and foodborne micro-organisms..
      /// </summary>
      public static string TheWHOGlobalAntimicrobialResistanceSurveillanceSystemCollectsAnnual {
         get {
            return ResourceManager.GetString("TheWHOGlobalAntimicrobialResistanceSurveillanceSystemCollectsAnnual", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to The WHONETSQLite option is only valid for an isolate listing analysis..
      /// </summary>
      public static string TheWHONETSQLiteOptionIsOnlyValidForAnIsolateListingAnalysis {
         get {
            return ResourceManager.GetString("TheWHONETSQLiteOptionIsOnlyValidForAnIsolateListingAnalysis", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Third.
      /// </summary>
      public static string Third {
         get {
            return ResourceManager.GetString("Third", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Third Generation Cephalosporin Resistant.
      /// </summary>
      public static string ThirdGenerationCephalosporinResistant {
         get {
            return ResourceManager.GetString("ThirdGenerationCephalosporinResistant", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This antibiotic has already been selected..
      /// </summary>
      public static string ThisAntibioticHasAlreadyBeenSelected {
         get {
            return ResourceManager.GetString("ThisAntibioticHasAlreadyBeenSelected", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to This antibiotic has not been tested before..
      /// </summary>
      public static string ThisAntibioticHasNotBeenTestedBefore {
         get {
            return ResourceManager.GetString("ThisAntibioticHasNotBeenTestedBefore", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This code is not in the CALNEVIO organism list..
      /// </summary>
      public static string ThisCodeIsNotInTheCALNEVIOOrganismList {
         get {
            return ResourceManager.GetString("ThisCodeIsNotInTheCALNEVIOOrganismList", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This code is not on the list..
      /// </summary>
      public static string ThisCodeIsNotOnTheList {
         get {
            return ResourceManager.GetString("ThisCodeIsNotOnTheList", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This code was not found in your code list.
      /// </summary>
      public static string ThisCodeWasNotFoundInYourCodeList {
         get {
            return ResourceManager.GetString("ThisCodeWasNotFoundInYourCodeList", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This configuration file is from CALNEVIO for DOS..
      /// </summary>
      public static string ThisConfigurationFileIsFromCALNEVIOForDOS {
         get {
            return ResourceManager.GetString("ThisConfigurationFileIsFromCALNEVIOForDOS", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This export has passed all consistency checks..
      /// </summary>
      public static string ThisExportHasPassedAllConsistencyChecks {
         get {
            return ResourceManager.GetString("ThisExportHasPassedAllConsistencyChecks", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This feature is not yet implemented..
      /// </summary>
      public static string ThisFeatureIsNotYetImplemented {
         get {
            return ResourceManager.GetString("ThisFeatureIsNotYetImplemented", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This file does not have the CALNEVIO 5 data structure..
      /// </summary>
      public static string ThisFileDoesNotHaveTheCALNEVIO5DataStructure {
         get {
            return ResourceManager.GetString("ThisFileDoesNotHaveTheCALNEVIO5DataStructure", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to This file does not have the CALNEVIO data structure..
      /// </summary>
      public static string ThisFileDoesNotHaveTheCALNEVIODataStructure {
         get {
            return ResourceManager.GetString("ThisFileDoesNotHaveTheCALNEVIODataStructure", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This file does not have the CALNEVIO for DOS data structure..
      /// </summary>
      public static string ThisFileDoesNotHaveTheCALNEVIOForDOSDataStructure {
         get {
            return ResourceManager.GetString("ThisFileDoesNotHaveTheCALNEVIOForDOSDataStructure", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This file has already been selected..
      /// </summary>
      public static string ThisFileHasAlreadyBeenSelected {
         get {
            return ResourceManager.GetString("ThisFileHasAlreadyBeenSelected", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to This file has the CALNEVIO for DOS data structure..
      /// </summary>
      public static string ThisFileHasTheCALNEVIOForDosDataStructure {
         get {
            return ResourceManager.GetString("ThisFileHasTheCALNEVIOForDosDataStructure", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This first report does not include some valuable data analysis features..
      /// </summary>
      public static string ThisFirstReportDoesNotIncludeSomeValuableDataAnalysisFeatures {
         get {
            return ResourceManager.GetString("ThisFirstReportDoesNotIncludeSomeValuableDataAnalysisFeatures", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This folder already exists.
      /// </summary>
      public static string ThisFolderAlreadyExists {
         get {
            return ResourceManager.GetString("ThisFolderAlreadyExists", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is a configuration file from BacLink for DOS..
      /// </summary>
      public static string ThisIsAConfigurationFileFromBacLinkForDOS {
         get {
            return ResourceManager.GetString("ThisIsAConfigurationFileFromBacLinkForDOS", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is an important finding..
      /// </summary>
      public static string ThisIsAnImportantFinding {
         get {
            return ResourceManager.GetString("ThisIsAnImportantFinding", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid code file..
      /// </summary>
      public static string ThisIsNotAValidCodeFile {
         get {
            return ResourceManager.GetString("ThisIsNotAValidCodeFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid dBASE (.dbf) file..
      /// </summary>
      public static string ThisIsNotaValidDbaseFile {
         get {
            return ResourceManager.GetString("ThisIsNotaValidDbaseFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid EARSS data file..
      /// </summary>
      public static string ThisIsNotAValidEarssDataFile {
         get {
            return ResourceManager.GetString("ThisIsNotAValidEarssDataFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid Etest result..
      /// </summary>
      public static string ThisIsNotAValidEtestResult {
         get {
            return ResourceManager.GetString("ThisIsNotAValidEtestResult", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to This is not a valid file name..
      /// </summary>
      public static string ThisIsNotAValidFileName {
         get {
            return ResourceManager.GetString("ThisIsNotAValidFileName", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid identification number..
      /// </summary>
      public static string ThisIsNotAValidIdentificationNumber {
         get {
            return ResourceManager.GetString("ThisIsNotAValidIdentificationNumber", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid Microsoft Excel Macro enabled file (.xlsm file) storing additional functions for importing non-CALNEVIO Access and EpiInfo data files to CALNEVIO..
      /// </summary>
      public static string ThisIsNotAValidMacroFile {
         get {
            return ResourceManager.GetString("ThisIsNotAValidMacroFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid report file..
      /// </summary>
      public static string ThisIsNotAValidReportFile {
         get {
            return ResourceManager.GetString("ThisIsNotAValidReportFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid result..
      /// </summary>
      public static string ThisIsNotAValidResult {
         get {
            return ResourceManager.GetString("ThisIsNotAValidResult", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This is not a valid CALNEVIO data file..
      /// </summary>
      public static string ThisIsNotAValidCALNEVIODataFile {
         get {
            return ResourceManager.GetString("ThisIsNotAValidCALNEVIODataFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This isolate is presumed to be resistant based on detection of inducible clindamycin resistance. It is now available only for research use..
      /// </summary>
      public static string ThisIsolateIsPresumedToBeResistantBasedOnDetectionOfInducibleClindamycinResistance {
         get {
            return ResourceManager.GetString("ThisIsolateIsPresumedToBeResistantBasedOnDetectionOfInducibleClindamycinResistance", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This past summer for other projects.
      /// </summary>
      public static string ThisPastSummerForOtherProjects {
         get {
            return ResourceManager.GetString("ThisPastSummerForOtherProjects", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This profile has already been defined. Please select a different profile or click on Edit to make additional edits to an existing profile..
      /// </summary>
      public static string ThisProfileHasAlreadyBeenDefined {
         get {
            return ResourceManager.GetString("ThisProfileHasAlreadyBeenDefined", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to This resistance profile.
      /// </summary>
      public static string ThisResistanceProfile {
         get {
            return ResourceManager.GetString("ThisResistanceProfile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This routine will add {0}.  Click OK to continue..
      /// </summary>
      public static string ThisRoutineWillAdd {
         get {
            return ResourceManager.GetString("ThisRoutineWillAdd", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This routine will not modify your antibiotic list..
      /// </summary>
      public static string ThisRoutineWillNotModifyYourAntibioticList {
         get {
            return ResourceManager.GetString("ThisRoutineWillNotModifyYourAntibioticList", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This routine will replace the original patient and specimen numbers by a new confidential patient identifier..
      /// </summary>
      public static string ThisRoutineWillReplaceTheOriginalPatientAndSpecimenNumbersByANewConfidentialPatientIdentifier {
         get {
            return ResourceManager.GetString("ThisRoutineWillReplaceTheOriginalPatientAndSpecimenNumbersByANewConfidentialPatientIdentifier", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This routine will update your antibiotic configuration according to EUCAST methods and breakpoints..
      /// </summary>
      public static string ThisRoutineWillUpdateYourAntibioticConfigurationAccordingToEucastMethodsAndBreakpoints {
         get {
            return ResourceManager.GetString("ThisRoutineWillUpdateYourAntibioticConfigurationAccordingToEucastMethodsAndBreakpoints", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to This value has already been selected..
      /// </summary>
      public static string ThisValueHasAlreadyBeenSelected {
         get {
            return ResourceManager.GetString("ThisValueHasAlreadyBeenSelected", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Time Elapsed.
      /// </summary>
      public static string TimeElapsed {
         get {
            return ResourceManager.GetString("TimeElapsed", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Time Period.
      /// </summary>
      public static string TimePeriod {
         get {
            return ResourceManager.GetString("TimePeriod", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Time Remaining:.
      /// </summary>
      public static string TimeRemainingColon {
         get {
            return ResourceManager.GetString("TimeRemainingColon", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to to 1.
      /// </summary>
      public static string to1 {
         get {
            return ResourceManager.GetString("to1", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To add additional species or antibiotics, select Add..
      /// </summary>
      public static string ToAddAdditionalSpeciesOrAntibioticsSelectAdd {
         get {
            return ResourceManager.GetString("ToAddAdditionalSpeciesOrAntibioticsSelectAdd", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To change the fonts used in menus, titles, and message boxes,  use &apos;Appearance&apos; in the Windows Control Panel..
      /// </summary>
      public static string ToChangeTheFontsUsedInMenusTitlesAndMessageBoxesUseAppearanceInTheWindowsControlPanel {
         get {
            return ResourceManager.GetString("ToChangeTheFontsUsedInMenusTitlesAndMessageBoxesUseAppearanceInTheWindowsControlPanel", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to To change the profile antibiotics, select an organism group and click on &apos;Edit&apos;.
      /// </summary>
      public static string ToChangeTheProfileAntibioticsSelectAnOrganismGroupAndClickOnEdit {
         get {
            return ResourceManager.GetString("ToChangeTheProfileAntibioticsSelectAnOrganismGroupAndClickOnEdit", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Todays Date.
      /// </summary>
      public static string TodaysDate {
         get {
            return ResourceManager.GetString("TodaysDate", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To define selection criteria, choose a data field and click on &apos;Define criteria&apos;..
      /// </summary>
      public static string ToDefineSelectionCriteriaChooseADataFieldAndClickOnDefineCriteria {
         get {
            return ResourceManager.GetString("ToDefineSelectionCriteriaChooseADataFieldAndClickOnDefineCriteria", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To include additional antibiotics, go to Laboratory Configuration -&gt; Antibiotics..
      /// </summary>
      public static string ToIncludeAdditionalAntibioticsGoToLaboratoryConfigurationAntibiotics {
         get {
            return ResourceManager.GetString("ToIncludeAdditionalAntibioticsGoToLaboratoryConfigurationAntibiotics", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To make modifications, go to the properties of this file in Windows and remove the &apos;Read-Only&apos; option..
      /// </summary>
      public static string ToMakeModificationsGoToThePropertiesOfThisFileInWindowsAndRemoveTheReadOnlyOption {
         get {
            return ResourceManager.GetString("ToMakeModificationsGoToThePropertiesOfThisFileInWindowsAndRemoveTheReadOnlyOption", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Top 5 Species by Specimen Category.
      /// </summary>
      public static string TopFiveSpeciesBySpecimenCategory {
         get {
            return ResourceManager.GetString("TopFiveSpeciesBySpecimenCategory", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Top Left.
      /// </summary>
      public static string TopLeft {
         get {
            return ResourceManager.GetString("TopLeft", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Top Right.
      /// </summary>
      public static string TopRight {
         get {
            return ResourceManager.GetString("TopRight", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Top Ten Species with the Most Isolates Tested.
      /// </summary>
      public static string TopTenSpeciesWithTheMostIsolatesTested {
         get {
            return ResourceManager.GetString("TopTenSpeciesWithTheMostIsolatesTested", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Total.
      /// </summary>
      public static string Total {
         get {
            return ResourceManager.GetString("Total", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Total Days in Cluster.
      /// </summary>
      public static string TotalDaysInCluster {
         get {
            return ResourceManager.GetString("TotalDaysInCluster", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Total Number of Test Results and Test Measurements.
      /// </summary>
      public static string TotalNumberOfTestResultsAndTestMeasurements {
         get {
            return ResourceManager.GetString("TotalNumberOfTestResultsAndTestMeasurements", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Total Occurrences.
      /// </summary>
      public static string TotalOccurrences {
         get {
            return ResourceManager.GetString("TotalOccurrences", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Total Tested.
      /// </summary>
      public static string TotalTested {
         get {
            return ResourceManager.GetString("TotalTested", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To use BacTrack, create the BacTrack dictionary again in the Data Analysis program..
      /// </summary>
      public static string ToUseBacTrackCreateTheBacTrackDictionaryAgainInTheDataAnalysisProgram {
         get {
            return ResourceManager.GetString("ToUseBacTrackCreateTheBacTrackDictionaryAgainInTheDataAnalysisProgram", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To use this feature, add the following field to your list of data fields  .
      /// </summary>
      public static string ToUseThisFeatureAddTheFollowingFieldToYourListOfDataFields {
         get {
            return ResourceManager.GetString("ToUseThisFeatureAddTheFollowingFieldToYourListOfDataFields", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To use this feature, select BacTrack and Build Dictionary  .
      /// </summary>
      public static string ToUseThisFeatureSelectBacTrackAndBuildDictionary {
         get {
            return ResourceManager.GetString("ToUseThisFeatureSelectBacTrackAndBuildDictionary", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to To use this feature, use Data Analysis to create a BacTrack dictionary  .
      /// </summary>
      public static string ToUseThisFeatureUseDataAnalysisToCreateABacTrackDictionary {
         get {
            return ResourceManager.GetString("ToUseThisFeatureUseDataAnalysisToCreateABacTrackDictionary", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Traditional.
      /// </summary>
      public static string Traditional {
         get {
            return ResourceManager.GetString("Traditional", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Translate.
      /// </summary>
      public static string Translate1 {
         get {
            return ResourceManager.GetString("Translate1", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Translate All Keys.
      /// </summary>
      public static string TranslateAllKeys {
         get {
            return ResourceManager.GetString("TranslateAllKeys", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Translate Code Dictionary  .
      /// </summary>
      public static string TranslateCodeDictionary {
         get {
            return ResourceManager.GetString("TranslateCodeDictionary", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Translate Single Key.
      /// </summary>
      public static string TranslateSingleKey {
         get {
            return ResourceManager.GetString("TranslateSingleKey", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Translation.
      /// </summary>
      public static string Translation {
         get {
            return ResourceManager.GetString("Translation", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Translation Key.
      /// </summary>
      public static string TranslationKey {
         get {
            return ResourceManager.GetString("TranslationKey", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Treatment.
      /// </summary>
      public static string Treatment {
         get {
            return ResourceManager.GetString("Treatment", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to True XDR.
      /// </summary>
      public static string TrueXDR {
         get {
            return ResourceManager.GetString("TrueXDR", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Try to send a measurement from your caliper..
      /// </summary>
      public static string TryToSendAMeasurementFromYourCaliper {
         get {
            return ResourceManager.GetString("TryToSendAMeasurementFromYourCaliper", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to txt.
      /// </summary>
      public static string txt {
         get {
            return ResourceManager.GetString("txt", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Txt 1.
      /// </summary>
      public static string Txt1 {
         get {
            return ResourceManager.GetString("Txt1", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Txt 2.
      /// </summary>
      public static string Txt2 {
         get {
            return ResourceManager.GetString("Txt2", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Txt3.
      /// </summary>
      public static string Txt3 {
         get {
            return ResourceManager.GetString("Txt3", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Type.
      /// </summary>
      public static string Type {
         get {
            return ResourceManager.GetString("Type", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Type to Filter.
      /// </summary>
      public static string TypeToFilter {
         get {
            return ResourceManager.GetString("TypeToFilter", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unable to Check for Updates.
      /// </summary>
      public static string UnableToCheckForUpdates {
         get {
            return ResourceManager.GetString("UnableToCheckForUpdates", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unable to Open Data File.
      /// </summary>
      public static string UnableToOpenDataFile {
         get {
            return ResourceManager.GetString("UnableToOpenDataFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Undefined.
      /// </summary>
      public static string Undefined {
         get {
            return ResourceManager.GetString("Undefined", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unexpected Data Value.
      /// </summary>
      public static string UnexpectedDataValue {
         get {
            return ResourceManager.GetString("UnexpectedDataValue", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unexpected Number of Interpretation Rules.
      /// </summary>
      public static string UnexpectedNumberOfInterpretationRules {
         get {
            return ResourceManager.GetString("UnexpectedNumberOfInterpretationRules", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unimplemented Export Format.
      /// </summary>
      public static string UnimplementedExportFormat {
         get {
            return ResourceManager.GetString("UnimplementedExportFormat", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to United States.
      /// </summary>
      public static string UnitedStates {
         get {
            return ResourceManager.GetString("UnitedStates", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unknown.
      /// </summary>
      public static string Unknown {
         get {
            return ResourceManager.GetString("Unknown", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unknown Cluster Analysis Method.
      /// </summary>
      public static string UnknownClusterAnalysisMethod {
         get {
            return ResourceManager.GetString("UnknownClusterAnalysisMethod", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unknown Initialization Procedure Requested for Data Entry.
      /// </summary>
      public static string UnknownInitializationProcedureRequestedForDataEntry {
         get {
            return ResourceManager.GetString("UnknownInitializationProcedureRequestedForDataEntry", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unrecognized Antibiotic.
      /// </summary>
      public static string UnrecognizedAntibioticCode {
         get {
            return ResourceManager.GetString("UnrecognizedAntibioticCode", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unrecognized Codes.
      /// </summary>
      public static string UnrecognizedCodes {
         get {
            return ResourceManager.GetString("UnrecognizedCodes", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unsupported Form Mode Requested.
      /// </summary>
      public static string UnsupportedFormModeRequested {
         get {
            return ResourceManager.GetString("UnsupportedFormModeRequested", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unusual Antibiotic.
      /// </summary>
      public static string UnusualAntibiotic {
         get {
            return ResourceManager.GetString("UnusualAntibiotic", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Unusual Species.
      /// </summary>
      public static string UnusualSpecies {
         get {
            return ResourceManager.GetString("UnusualSpecies", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Up.
      /// </summary>
      public static string Up1 {
         get {
            return ResourceManager.GetString("Up1", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Upcoming revisions to this report.
      /// </summary>
      public static string UpcomingRevisionsToThisReport {
         get {
            return ResourceManager.GetString("UpcomingRevisionsToThisReport", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update a GLASS Laboratory.
      /// </summary>
      public static string UpdateAGlassLaboratory {
         get {
            return ResourceManager.GetString("UpdateAGlassLaboratory", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update a Laboratory from a Data File.
      /// </summary>
      public static string UpdateALaboratoryFromADataFile {
         get {
            return ResourceManager.GetString("UpdateALaboratoryFromADataFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update a Laboratory to EUCAST.
      /// </summary>
      public static string UpdateALaboratoryToEucast {
         get {
            return ResourceManager.GetString("UpdateALaboratoryToEucast", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update an EARS-Net/CAESAR Laboratory.
      /// </summary>
      public static string UpdateAnEARSNetCAESARLaboratory {
         get {
            return ResourceManager.GetString("UpdateAnEARSNetCAESARLaboratory", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update a CALNEVIO Elretia Laboratory.
      /// </summary>
      public static string UpdateaCALNEVIOElretiaLaboratory {
         get {
            return ResourceManager.GetString("UpdateaCALNEVIOElretiaLaboratory", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update breakpoints.
      /// </summary>
      public static string UpdateBreakpoints1 {
         get {
            return ResourceManager.GetString("UpdateBreakpoints1", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update Data Files to SQLite.
      /// </summary>
      public static string UpdateDataFilesToSQLite {
         get {
            return ResourceManager.GetString("UpdateDataFilesToSQLite", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update Laboratory.
      /// </summary>
      public static string UpdateLaboratory {
         get {
            return ResourceManager.GetString("UpdateLaboratory", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update Laboratory Configuration.
      /// </summary>
      public static string UpdateLaboratoryConfiguration {
         get {
            return ResourceManager.GetString("UpdateLaboratoryConfiguration", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update Laboratory to EUCAST.
      /// </summary>
      public static string UpdateLaboratoryToEucast {
         get {
            return ResourceManager.GetString("UpdateLaboratoryToEucast", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update Laboratory to EUCAST.
      /// </summary>
      public static string UpdateLaboratoryToEUCAST1 {
         get {
            return ResourceManager.GetString("UpdateLaboratoryToEUCAST1", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Update CALNEVIO for DOS data file.
      /// </summary>
      public static string UpdateCALNEVIOForDOSDataFile1 {
         get {
            return ResourceManager.GetString("UpdateCALNEVIOForDOSDataFile1", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Update CALNEVIO for DOS data files to SQLite.
      /// </summary>
      public static string UpdateWHONETforDOSDataFiles {
         get {
            return ResourceManager.GetString("UpdateWHONETforDOSDataFiles", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Upgrade.
      /// </summary>
      public static string Upgrade {
         get {
            return ResourceManager.GetString("Upgrade", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Upload.
      /// </summary>
      public static string Upload {
         get {
            return ResourceManager.GetString("Upload", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to &quot;Upload a Laboratory&quot; file.
      /// </summary>
      public static string UploadALaboratoryFile {
         get {
            return ResourceManager.GetString("UploadALaboratoryFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Upload File.
      /// </summary>
      public static string UploadFile {
         get {
            return ResourceManager.GetString("UploadFile", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Upload Laboratory.
      /// </summary>
      public static string UploadLaboratory {
         get {
            return ResourceManager.GetString("UploadLaboratory", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Up One Level.
      /// </summary>
      public static string UpOneLevel {
         get {
            return ResourceManager.GetString("UpOneLevel", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Urine.
      /// </summary>
      public static string Urine {
         get {
            return ResourceManager.GetString("Urine", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Urogenital.
      /// </summary>
      public static string Urogenital {
         get {
            return ResourceManager.GetString("Urogenital", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use a date filter..
      /// </summary>
      public static string UseADateFilter {
         get {
            return ResourceManager.GetString("UseADateFilter", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Use a filter for laboratory and country code..
      /// </summary>
      public static string UseAFilterForLaboratoryAndCountryCode {
         get {
            return ResourceManager.GetString("UseAFilterForLaboratoryAndCountryCode", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use codes from a file  .
      /// </summary>
      public static string UseCodesFromAFile1 {
         get {
            return ResourceManager.GetString("UseCodesFromAFile1", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use codes from the table below  .
      /// </summary>
      public static string UseCodesFromTheTableBelow1 {
         get {
            return ResourceManager.GetString("UseCodesFromTheTableBelow1", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use &apos;Escherichia coli&apos; for the gram-negative organism group and &apos;Staphylococcus aureus&apos; for the gram-positive group.
      /// </summary>
      public static string UseEscherichiaColiForTheGram {
         get {
            return ResourceManager.GetString("UseEscherichiaColiForTheGram", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use the first isolate in the data file to define the start date..
      /// </summary>
      public static string UseFirstIsolateInDataFileForStartDate {
         get {
            return ResourceManager.GetString("UseFirstIsolateInDataFileForStartDate", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use intrinsic resistance rules.
      /// </summary>
      public static string UseIntrinsicResistanceRules {
         get {
            return ResourceManager.GetString("UseIntrinsicResistanceRules", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use only numbers in the encrypted output..
      /// </summary>
      public static string UseOnlyNumbersInTheEncryptedOutput {
         get {
            return ResourceManager.GetString("UseOnlyNumbersInTheEncryptedOutput", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to User Defined.
      /// </summary>
      public static string UserDefined {
         get {
            return ResourceManager.GetString("UserDefined", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to User Defined Alert.
      /// </summary>
      public static string UserDefinedAlert {
         get {
            return ResourceManager.GetString("UserDefinedAlert", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to User Defined Antibiotic.
      /// </summary>
      public static string UserDefinedAntibiotic {
         get {
            return ResourceManager.GetString("UserDefinedAntibiotic", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to User Defined Antibiotics.
      /// </summary>
      public static string UserDefinedAntibiotics {
         get {
            return ResourceManager.GetString("UserDefinedAntibiotics", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to User Defined Breakpoints.
      /// </summary>
      public static string UserDefinedBreakpoints {
         get {
            return ResourceManager.GetString("UserDefinedBreakpoints", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to User Defined Criteria.
      /// </summary>
      public static string UserDefinedCriteria {
         get {
            return ResourceManager.GetString("UserDefinedCriteria", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to User Defined Field.
      /// </summary>
      public static string UserDefinedField {
         get {
            return ResourceManager.GetString("UserDefinedField", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to User Defined Reports.
      /// </summary>
      public static string UserDefinedReports {
         get {
            return ResourceManager.GetString("UserDefinedReports", resourceCulture);
         }
      }
      
      /// <summary>
      ///   Looks up a localized string similar to Username.
      /// </summary>
      public static string Username {
         get {
            return ResourceManager.GetString("Username", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Users.
      /// </summary>
      public static string Users {
         get {
            return ResourceManager.GetString("Users", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use special interpretation rules.
      /// </summary>
      public static string UseSpecialInterpretationRules {
         get {
            return ResourceManager.GetString("UseSpecialInterpretationRules", resourceCulture);
         }
      }

      /// <summary>
      ///   Looks up a localized string similar to Use the breakpoints from my laboratory configuration.
      /// </summary>
      public static string UseTheBreakpointsFromMyLaboratoryConfiguration {
         get {
            return ResourceManager.GetString("UseTheBreakpointsFromMyLaboratoryConfiguration", resourceCulture);
         }
      }
   }
}
