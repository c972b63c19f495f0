/*
 * Holds the column names of the standard data fields as string constants, in nested static classes
 * by topic, together with a field count limit and the set of standard fields whose length the user
 * may change. That set is built from four of these constants, so it follows them if a value
 * changes. Being const, the values are copied into each compiled caller, and a changed value
 * reaches another assembly only after that assembly is rebuilt. Every value shown is at most 10
 * characters long, and several, such as "PATIENT_ID" and "CARBAPENEM", use all 10.
 */
using System.Collections.Generic;

namespace TorroTec
{
	/// <summary>
	/// Names of the standard data fields (dBASE-style column names, at most 10 characters), grouped as
	/// on the field configuration screens. They are const so that callers can use them as case labels.
	/// </summary>
	public static class CommonFields
	{
		/// <summary>
		/// Upper bound of the arrays a delimited import line is split into.
		/// </summary>
		public const int MaximumSplitFieldCount = 1000;

		/// <summary>
		/// Standard fields whose length the user may change.
		/// </summary>
		public static HashSet<string> PartiallyConfigurableStandardFields { get; private set; } = new HashSet<string>() { Origin.PatientID, Specimen.SpecimenNumber, Microbiology.LocalOrganismCode, Specimen.LocalSpecimenCode };

		/// <summary>
		/// Inside this class the constant Origin hides the class Origin; elsewhere in CommonFields,
		/// Origin still names the class, as in the set above.
		/// </summary>
		public static class Hidden
		{
			public const string Country_A = "COUNTRY_A";
			public const string Laboratory = "LABORATORY";
			public const string Origin = "ORIGIN";
			public const string IsolateNumber = "ISOL_NUM";
			public const string DateOfDataEntry = "DATE_DATA";
			public const string OrganismType = "ORG_TYPE";
			/// <summary>
			/// SPEC_CODE and Specimen.SpecimenType ("SPEC_TYPE") are two separate columns.
			/// </summary>
			public const string SpecimenTypeNumeric = "SPEC_CODE";
		}

		/// <summary>
		/// PatientID is one of the four fields in PartiallyConfigurableStandardFields.
		/// </summary>
		public static class Origin
		{
			public const string PatientID = "PATIENT_ID";
			public const string LastName = "LAST_NAME";
			public const string FirstName = "FIRST_NAME";
			public const string MiddleName = "MID_NAME";
			public const string FullName = "FULL_NAME";
			public const string Sex = "SEX";
			public const string Age = "AGE";
			public const string AgeGroup = "AGE_GROUP";
			public const string DateOfBirth = "DATE_BIRTH";
			public const string PatientType = "PAT_TYPE";
		}

		public static class Location
		{
			public const string Ward = "WARD";
			public const string Institution = "INSTITUT";
			public const string Department = "DEPARTMENT";
			public const string WardType = "WARD_TYPE";
			public const string DateOfAdmission = "DATE_ADMIS";
			public const string HealthcareFacilityType = "HCF_TYPE";
			public const string InfectionOrigin = "INF_ORIGIN";
			public const string City = "CITY";
			public const string County = "COUNTY";
			public const string District = "DISTRICT";
			public const string Region = "REGION";
			public const string State = "STATE";
			public const string ZipCode = "ZIP_CODE";
			public const string Latitude = "LATITUDE";
			public const string Longitude = "LONGITUDE";
			public const string FarmNumber = "FARM_NUM";
			public const string FarmType = "FARM_TYPE";
		}

		/// <summary>
		/// SpecimenNumber and LocalSpecimenCode belong to PartiallyConfigurableStandardFields.
		/// </summary>
		public static class Specimen
		{
			public const string SpecimenNumber = "SPEC_NUM";
			public const string SpecimenDate = "SPEC_DATE";
			public const string SpecimenType = "SPEC_TYPE";
			public const string LocalSpecimenCode = "LOCAL_SPEC";
			public const string Reason = "SPEC_REAS";
			public const string HospitalDay = "HOSP_DAY";
			public const string DateReceived = "DATE_RECV";
			public const string SubmissionDate = "DATE_SUBM";
			public const string Submitter = "SUBMITTER";
			public const string CaseNumber = "CASE_NUM";
			public const string IsReferenceLabSample = "REF_SAMPLE";
			public const string IsScreeningSample = "SCREENING";
			public const string PooledSampling = "POOLED";
			public const string TimeToPositivity = "TIME_POS";
		}

		/// <summary>
		/// LocalOrganismCode belongs to PartiallyConfigurableStandardFields. Organism and
		/// LocalOrganismCode are separate columns.
		/// </summary>
		public static class Microbiology
		{
			public const string Organism = "ORGANISM";
			public const string LocalOrganismCode = "LOCAL_ORG";
			public const string Serotype = "SEROTYPE";
			public const string BetaLactamase = "BETA_LACT";
			public const string ESBL = "ESBL";
			public const string CarbapenemResistance = "CARBAPENEM";
			public const string MRSA = "MRSA";
			public const string MrsaScreeningTest = "MRSA_SCRN";
			public const string VRE = "VRE";
			public const string InducibleClindamycinResistance = "INDUC_CLI";
			public const string MecA_PCR = "MECA_PCR";
			public const string MecC_PCR = "MECC_PCR";
			public const string PBP2A_AGGL = "PBP2A_AGGL";
			public const string AmpC = "AMPC";
			public const string BLNAR = "BLNAR";
			public const string TestMethod = "TESTMETHOD";
			public const string TestGuideline = "GUIDELINE";
			public const string AST_Date = "DATE_AST";
			public const string IdentificationMethod = "ID_METHOD";
			public const string Quantity = "QUANTITY";
			public const string Epithelial = "EPITHELIAL";
			public const string Leukocyte = "LEUKOCYTE";
			public const string Clonal = "CLONAL";
			public const string StorageLocation = "STORAGELOC";
			public const string StorageNumber = "STORAGENUM";
			public const string Biobanked = "BIOBANKED";
			public const string BiobankDatabase = "BIOBANK_DB";
			public const string BiobankSampleID = "BIOBANK_ID";
			public const string WGS_Performed = "WGS";
			public const string WGS_Database = "WGS_DB";
			public const string WGS_SampleID = "WGS_ID";
		}

		public static class Disease
		{
			public const string CysticFibrosis = "CYS_FIB";
		}

		/// <summary>
		/// The nested class's names are reached through two levels, as
		/// CommonFields.Other.WHO_BloodCultureStudy.FungalGeneForIdentification.
		/// </summary>
		public static class Other
		{
			public const string Comment = "COMMENT";

			/// <summary>
			/// Each name here has a sixth character other than D: E in FUN_METHID and FUN_GENEID, O
			/// in FUN_SOFTID, S in FUN_ASTMET. A new fungal field name needs the same check.
			/// </summary>
			public static class WHO_BloodCultureStudy
			{
				// not FUN_ID...: a name like FUN_IDMETH (3 characters, _, a letter, D) reads as an antibiotic's (Misc.IsAntibioticField)
				public const string FungalIdentificationMethod = "FUN_METHID";
				public const string FungalIdentificationSoftwareVersion = "FUN_SOFTID";
				public const string FungalGeneForIdentification = "FUN_GENEID";
				public const string FungalSusceptibilityTestMethod = "FUN_ASTMET";
			}
		}

		/// <summary>
		/// Columns of the %R/I/S analysis output.
		/// </summary>
		public static class RIS
		{
			/// <summary>
			/// NUM_TESTED uses all 10 characters, so no longer name fits beside it.
			/// </summary>
			public const string NumberTested = "NUM_TESTED";
			public const string WHO_AWaRe = "WHO_AWARE";
		}

		/// <summary>
		/// Columns of the resistance profile listings and summaries.
		/// </summary>
		public static class ResistanceProfiles
		{
			/// <summary>
			/// PROFILE and PROFLONG are separate columns; the second is cut to 8 characters to fit
			/// the limit.
			/// </summary>
			public const string Profile = "PROFILE";
			public const string ProfileLong = "PROFLONG";
			public const string ResistanceClasses = "RES_CLASS";
			public const string NumberResistant = "NUM_RES";
			public const string NumberMissing = "NUM_MISS";
			public const string NumberOfClassesTested = "NUM_CL_TST";
			public const string NumberOfClassesNonsusceptible = "NUM_CL_NS";
			public const string MDR = "MDR";
			public const string XDR = "XDR";
			public const string PDR = "PDR";
		}

		/// <summary>
		/// Columns of analysis outputs.
		/// </summary>
		public static class AnalysisOutput
		{
			/// <summary>
			/// MACRONAME is 9 characters.
			/// </summary>
			public const string MacroName = "MACRONAME";
			public const string IsolatesPerPatient = "ISOLPERPAT";
		}

		/// <summary>
		/// Notes and strain fields of the PrilaLia export.
		/// </summary>
		public static class PrilaLia
		{
			/// <summary>
			/// Most of the notes names end in "_NT". GuidelineNotes cannot: "PL_GUIDE" plus "_NT"
			/// would be 11 characters, so it is "PL_GUIDENT" at exactly 10.
			/// </summary>
			public const string StrainCode = "STRAIN";
			public const string StrainNotes = "STRAIN_NT";
			public const string Guideline = "PL_GUIDE";
			public const string GuidelineVersion = "PL_GUIDEV";
			public const string GuidelineNotes = "PL_GUIDENT";
			public const string InterpretationCriteria = "PL_INTERP";
			public const string ResistancePhenotype = "PL_RESPHEN";
			public const string MarketCategoryNotes = "MARKET_NT";
			public const string OriginNotes = "ORIGIN_NT";
			public const string ProductionNotes = "PROD_NT";
			public const string SpeciesNotes = "SPECIES_NT";
			public const string SpeciesScaleNotes = "SPSCALE_NT";
			public const string SpecimenNotes = "SPEC_NT";
			public const string SpecimenReasonNotes = "SPREAS_NT";
		}
	}
}
