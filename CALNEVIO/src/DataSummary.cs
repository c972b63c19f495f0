/*
 * Holds fixed column names for two export layouts, a case-insensitive set of interpretation codes,
 * and a routine that runs a data filter. The two header classes expose read-only strings whose
 * values match their own property names, one class per layout. FilterDataFiles checks each input
 * file, writes every setting for an isolate listing saved as one CALNEVIO SQLite file into
 * Globals, and only then calls modAnalysisRoutines.BeginAnalysis.
 */
using System;
using System.Collections.Generic;
using TorroTec;

namespace CALNEVIO
{
	/// <summary>
	/// Forms data structures for exporting data to EARS-Net format
	/// </summary>
	public class EARSNet_Headers_v4
	{
		/// <summary>
		/// Every value equals its property name, and the private setter lets only this class change
		/// it, which it never does. Several names differ from the CAESAR set, such as SubjectCode
		/// against Subject, PatientId against PatientCounter and AntimicrobialAgent against
		/// Antibiotic, so the two classes are not interchangeable.
		/// </summary>
		public static string NationalRecordID { get; private set; } = "NationalRecordID";
		public static string SubjectCode { get; private set; } = "SubjectCode";
		public static string ReportingCountry { get; private set; } = "ReportingCountry";
		public static string Status { get; private set; } = "Status";
		public static string HealthTopic { get; private set; } = "HealthTopic";
		public static string DateUsedForStatistics { get; private set; } = "DateUsedForStatistics";
		public static string DataSource { get; private set; } = "DataSource";
		public static string AntimicrobialAgent { get; private set; } = "AntimicrobialAgent";
		public static string Age { get; private set; } = "Age";
		public static string DateOfHospitalisation { get; private set; } = "DateOfHospitalisation";
		public static string ZoneTestDiskLoad { get; private set; } = "ZoneTestDiskLoad";
		public static string ResultESBL { get; private set; } = "ResultESBL";
		public static string Gender { get; private set; } = "Gender";
		public static string HospitalId { get; private set; } = "HospitalId";
		public static string HospitalUnitType { get; private set; } = "HospitalUnitType";
		public static string IsolateId { get; private set; } = "IsolateId";
		public static string LaboratoryCode { get; private set; } = "LaboratoryCode";
		public static string Pathogen { get; private set; } = "Pathogen";
		public static string PatientId { get; private set; } = "PatientId";
		public static string PatientType { get; private set; } = "PatientType";
		public static string ResultCarbapenemase { get; private set; } = "ResultCarbapenemase";
		/// <summary>
		/// Results come in Grad, MIC and Zone families, each with its own SIR and value column;
		/// Grad and MIC also have a sign column, Zone has none, and its disk load is the separate
		/// ZoneTestDiskLoad column.
		/// </summary>
		public static string GradSusceptibilitySign { get; private set; } = "GradSusceptibilitySign";
		public static string GradSIR { get; private set; } = "GradSIR";
		public static string GradValue { get; private set; } = "GradValue";
		public static string MICSusceptibilitySign { get; private set; } = "MICSusceptibilitySign";
		public static string MICSIR { get; private set; } = "MICSIR";
		public static string MICValue { get; private set; } = "MICValue";
		public static string ResultPbp2aAggl { get; private set; } = "ResultPbp2aAggl";
		public static string ResultPCRMec { get; private set; } = "ResultPCRMec";
		public static string ZoneSIR { get; private set; } = "ZoneSIR";
		public static string ZoneValue { get; private set; } = "ZoneValue";
		public static string Serotype { get; private set; } = "Serotype";
		public static string SIR { get; private set; } = "SIR";
		public static string Specimen { get; private set; } = "Specimen";
		public static string ReferenceGuidelinesSIR { get; private set; } = "ReferenceGuidelinesSIR";
    }

	/// <summary>
	/// Forms data structures for exporting data to CAESAR format
	/// </summary>
	public class CAESAR_Headers_v3
	{ 
		/// <summary>
		/// Values again equal the names; here most result columns carry a Result prefix, Id becomes
		/// ID, and RecordType and RecordTypeVersion are added.
		/// </summary>
		public static string RecordID { get; private set; } = "RecordID";
		public static string RecordType { get; private set; } = "RecordType";
		public static string RecordTypeVersion { get; private set; } = "RecordTypeVersion";
		public static string ReportingCountry { get; private set; } = "ReportingCountry";
		public static string Status { get; private set; } = "Status";
		public static string Subject { get; private set; } = "Subject";
		public static string DateUsedForStatistics { get; private set; } = "DateUsedForStatistics";
		public static string DataSource { get; private set; } = "DataSource";
		public static string Antibiotic { get; private set; } = "Antibiotic";
		public static string Age { get; private set; } = "Age";
		public static string DateOfHospitalisation { get; private set; } = "DateOfHospitalisation";
		public static string DiskLoad { get; private set; } = "DiskLoad";
		public static string ESBL { get; private set; } = "ESBL";
		public static string Gender { get; private set; } = "Gender";
		public static string HospitalID { get; private set; } = "HospitalID";
		public static string HospitalUnitType { get; private set; } = "HospitalUnitType";
		public static string IsolateID { get; private set; } = "IsolateID";
		public static string LaboratoryCode { get; private set; } = "LaboratoryCode";
		public static string Pathogen { get; private set; } = "Pathogen";
		public static string PatientCounter { get; private set; } = "PatientCounter";
		public static string PatientType { get; private set; } = "PatientType";
		public static string ResultCarbapenemases { get; private set; } = "ResultCarbapenemases";
		public static string ResultGradSign { get; private set; } = "ResultGradSign";
		public static string ResultGradSIR { get; private set; } = "ResultGradSIR";
		public static string ResultGradValue { get; private set; } = "ResultGradValue";
		public static string ResultMICSign { get; private set; } = "ResultMICSign";
		public static string ResultMICSIR { get; private set; } = "ResultMICSIR";
		public static string ResultMICValue { get; private set; } = "ResultMICValue";
		public static string ResultPbp2aAggl { get; private set; } = "ResultPbp2aAggl";
		public static string ResultPCRMec { get; private set; } = "ResultPCRMec";
		public static string ResultZoneSIR { get; private set; } = "ResultZoneSIR";
		public static string ResultZoneValue { get; private set; } = "ResultZoneValue";
		public static string Serotype { get; private set; } = "Serotype";
		public static string SIR { get; private set; } = "SIR";
		public static string Specimen { get; private set; } = "Specimen";
		public static string ReferenceGuidelinesSIR { get; private set; } = "ReferenceGuidelinesSIR";
    }
    #region Import
    #endregion Import

    #region Export

    /// <summary>
    /// Contains the data structures for exporting to EARS-Net(4.0)/CAESAR(3.0).
    /// </summary>
    public class ExportLibrary
	{ 
		/// <summary>
		/// The comparer ignores case, so lower-case codes match too. The set holds the Susceptible,
		/// SusceptibleDoseDependent, NonSusceptible, Intermediate and Resistant codes, each plain
		/// and with the QuestionMark code appended, plus WildType and NonWildType in plain form
		/// only.
		/// </summary>
		internal static HashSet<string> IgnoredMeasurements { get; private set; } = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase)
		{
			AMR_Engine.Constants.InterpretationCodes.Susceptible,
			AMR_Engine.Constants.InterpretationCodes.Susceptible + AMR_Engine.Constants.InterpretationCodes.QuestionMark,
			AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent,
			AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent + AMR_Engine.Constants.InterpretationCodes.QuestionMark,
			AMR_Engine.Constants.InterpretationCodes.NonSusceptible,
			AMR_Engine.Constants.InterpretationCodes.NonSusceptible + AMR_Engine.Constants.InterpretationCodes.QuestionMark,
			AMR_Engine.Constants.InterpretationCodes.Intermediate,
			AMR_Engine.Constants.InterpretationCodes.Intermediate + AMR_Engine.Constants.InterpretationCodes.QuestionMark,
			AMR_Engine.Constants.InterpretationCodes.Resistant,
			AMR_Engine.Constants.InterpretationCodes.Resistant + AMR_Engine.Constants.InterpretationCodes.QuestionMark,
			AMR_Engine.Constants.InterpretationCodes.WildType,
			AMR_Engine.Constants.InterpretationCodes.NonWildType,
		};

		#region Structural methods
		#endregion Structural methods
    }

    #endregion Export
    /// <summary>
    /// Runs an isolate-listing analysis whose only output is a CALNEVIO SQLite file holding the
    /// selected data.
    /// </summary>
    public class QuickAnalysisFiltering
    {
        /// <summary>
        /// Sets Globals up for an isolate-listing analysis written to outputFilePath and
        /// outputFileName, then starts it; slot 0 of datafiles is never read.
        /// </summary>
        public static void FilterDataFiles(FileNameInfo[] datafiles, string outputFilePath, string outputFileName)
        {
            // One slot per element of datafiles, so each index the loop visits has a slot for
            // CheckValidDataFile to write through its ref parameter.
            string[] ImportedFiles = new string[1 + datafiles.GetUpperBound(0) - datafiles.GetLowerBound(0)];

            // Starts at 1, matching the slot-1 use of the other arrays in this method.
            for (int i = 1; i <= datafiles.GetUpperBound(0); i++)
            {
                FileNameInfo f = datafiles[i];
                modDatabaseTools.CheckValidDataFile(f.FilePath, f.FileName, ref ImportedFiles[i]);
            }

            // The run is labelled with the data-filter resource string and set to a plain isolate
            // listing without the summary part.
            Globals.Analysis.MacroName = TorroTec.TorroTec_Resources.Resources.DataFilter;
            Globals.Analysis.Study = AnalysisStudyTypes.IsolateListing;
            Globals.Analysis.LineListingAndSummary = false;

            Globals.Analysis.OutputMode = OutputModes.File;

            Globals.Analysis.ListingSummaryColumnVariable = 1;
            Globals.Analysis.ProfileSummaryColumnVariable = 1;

            // When no organism is chosen, because the array ends at slot 0 or slot 1 has an empty
            // code, the selection becomes a two-slot array whose slot 1 is "ALL"; an existing
            // selection is left untouched.
            if (Microsoft.VisualBasic.Information.UBound(Globals.s_analysisOrganisms) == 0 || string.IsNullOrEmpty(Globals.s_analysisOrganisms[1].Code))
            {
                Globals.s_analysisOrganisms = new TorroTec.Organism[2];
                Globals.s_analysisOrganisms[1].Code = "ALL";
            }

            // Replaces the analysis file list with a new array of the same length as datafiles,
            // filled from index 1 upward.
            Globals.s_analysisFiles = new FileNameInfo[1 + datafiles.GetUpperBound(0)];
                for (int i = 1; i <= Globals.s_analysisFiles.GetUpperBound(0); i++)
                    Globals.s_analysisFiles[i] = datafiles[i];

            // Output goes in CALNEVIO SQLite format to exactly one file, at the path and name the
            // caller gave.
            Globals.s_analysisExportFiles.OutputFileFormat = TorroTec.DataFileFormats.CALNEVIO_SQLite;

            // Output is written using the CALNEVIO structure, as a single export file at the given
            // path and name.
            Globals.s_analysisExportFiles.OutputToCALNEVIOStructure = true;

            Globals.s_analysisExportFiles.NumExportFiles = 1;

            Globals.s_analysisExportFiles.FirstExportFilePath = outputFilePath;

            Globals.s_analysisExportFiles.FirstExportFileName = outputFileName;

            // These locals exist because BeginAnalysis takes them by ref; all start at 0 or false,
            // and the call also passes default dates, an empty string and false flags.
            int tRecords = 0;
            bool ATUTable = false;
            bool FrequencyTable = false;
            bool OrganismBreakdown = false;
            bool PromptToExportPPT = false;
            bool SummaryTable = false;
            bool QualityControl = false;

            modAnalysisRoutines.BeginAnalysis(ref tRecords, ref ATUTable, ref FrequencyTable, ref OrganismBreakdown, ref PromptToExportPPT, ref SummaryTable, ref QualityControl, default(System.DateTime), "", false, default(System.DateTime), default(System.DateTime), false);
        }

    }
}
