/*
 * Defines two settings objects. LaboratoryInfo holds configuration values kept in the database:
 * network flags, breakpoint and notification settings, cluster field names, code-list settings,
 * laboratory and country identity, and a nested EncryptionSettingsContainer with privacy options
 * for exported patient data. Every string starts empty, every date starts at DateTime.MinValue and
 * the rule-set array starts empty, so among reference-typed members only AMR_EngineConfig is null
 * on a new instance. CoreFieldPositions maps standard layout fields to column positions:
 * FindStandardFields first calls Initialize to mark every position as not found, then walks the
 * field list once and records the position of each recognized database name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TorroTec;
using AMRIE.Library;

namespace CALNEVIO
{
    /// <summary>
    /// Configuration settings stored in the database.
    /// </summary>
    internal class LaboratoryInfo
    {
        #region Constructor

        /// <summary>
        /// Does no work; every default comes from the property and field initializers, which run
        /// before this body.
        /// </summary>
        public LaboratoryInfo()
        {
        }

        #endregion //Constructor

        #region Instance Properties

        /// <summary>
        /// Gets or sets whether or not this laboratory belongs to a human clinical laboratory network.
        /// </summary>
        public bool HumanLab { get; set; }

        /// <summary>
        /// Gets or sets whether or not this laboratory belongs to an animal clinical laboratory network.
        /// </summary>
        public bool AnimalLab { get; set; }

        /// <summary>
        /// Gets or sets whether or not this laboratory belongs to a food clinical laboratory network.
        /// </summary>
        public bool FoodLab { get; set; }

        /// <summary>
        /// Gets or sets whether or not this laboratory belongs to an environmental clinical laboratory network.
        /// </summary>
        public bool EnvironmentalLab { get; set; }

        /// <summary>
        /// Gets or sets the value corresponding to default breakpoint selection.
        /// </summary>
        public int DefaultTestMethod { get; set; }

        /// <summary>
        /// Gets or sets the name of the configuration file that was used to configure this laboratory.
        /// </summary>
        public string ConfigurationFile { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the value corresponding to a configuration file's version.
        /// </summary>
        public string ConfigFileVersion { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets whether this database is configured to use the keyboard wedge.
        /// </summary>
        public bool Caliper { get; set; }

        /// <summary>
        /// Gets or sets the COM port to which the keyboard wedge is connected.
        /// </summary>
        public string CaliperPort { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets whether this database is configured to use glass mode.
        /// </summary>
        public bool GlassMode { get; set; }

        /// <summary>
        /// Gets or sets whether this database is configured to use EGASP mode.
        /// </summary>
        public bool EGASP_Mode { get; set; }

        /// <summary>
        /// Gets or sets the AMR Analyzer configuration loaded from the database.
        /// </summary>
        public AMR_Engine.InterpretationConfiguration AMR_EngineConfig { get; set; }

        /// <summary>
        /// Gets or sets the name of the breakpoint reference associated with this configuration.
        /// </summary>
        public string BreakpointReference { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the year of the most recent legacy breakpoint standards release notification received by CALNEVIO.
        /// </summary>
        public int LegacyBreakpointsNotificationYear { get; set; }

        /// <summary>
        /// Gets or sets the revision number of the most recent legacy breakpoint standards release notification received by CALNEVIO.
        /// </summary>
        public int LegacyBreakpointsNotificationRevisionNumber { get; set; }

        /// <summary>
        /// Gets or sets the release date of the most recent legacy breakpoint standards release notification received by CALNEVIO.
        /// </summary>
        public DateTime LegacyBreakpointsNotificationDate { get; set; } = DateTime.MinValue;

        /// <summary>
        /// Gets or sets the year of the most recent dynamic breakpoint standards release notification received by CALNEVIO.
        /// </summary>
        public int DynamicBreakpointsNotificationYear { get; set; }

        /// <summary>
        /// Gets or sets the release date of the most recent dynamic breakpoint standards release notification received by CALNEVIO.
        /// </summary>
        public DateTime DynamicBreakpointsNotificationDate { get; set; } = DateTime.MinValue;

        /// <summary>
        /// Gets or sets whether this database is configured to use dynamic breakpoints.
        /// </summary>
        public bool UseDynamicBreakpoints { get; set; }

        /// <summary>
        /// Gets or sets the most recent year the laboratory updated the drug set per advice from the AMR-RG.
        /// </summary>
        public int DynamicBreakpointsRecommendationYear { get; set; }

        /// <summary>
        /// Gets or sets the release date of the most recent dynamic breakpoint drug set recommendation release from the AMR-RG.
        /// </summary>
        public DateTime DynamicBreakpointsRecommendationDate { get; set; } = DateTime.MinValue;

        /// <summary>
        /// The list of predefined expert rule sets relevant to this laboratory.
        /// </summary>
        public string[] PredefinedExpertRuleSets = Array.Empty<string>();

        /// <summary>
        /// Gets or sets the name of the field used for the ward two days prior when delineating clusters.
        /// </summary>
        public string ClusterWard2DaysPriorField { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the name of the field used as the secondary patient ID when delineating clusters.
        /// </summary>
        public string ClusterSecondaryPatientIDField { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the string that starts all cluster codes.
        /// </summary>
        public string ClusterOriginalInstitutionCode { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets whether or not the Isolate ID portion of this database's cluster codes vary per the [CALNEVIO Cluster Parameter] layout field.
        /// </summary>
        public bool ClusterIsolateIDVariesOnRefinalization { get; set; }

        /// <summary>
        /// Gets or sets the field name used as the search key.
        /// </summary>
        public string ClusterIsolateIDField { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the field name used as the encounter ID.
        /// </summary>
        public string ClusterEncounterIDField { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the code page used in populating the code lists.
        /// </summary>
        public int CodeListCodePage { get; set; }

        /// <summary>
        /// Gets or sets the file extension of the code list file used to populate the CODES and STD_CODES tables.
        /// </summary>
        public string CodeListFileOrigin { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets a list of string field names and graph field names.
        /// </summary>
        public string SupplementalDataFieldList { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets these laboratory's encryption settings fetched from the database's configuration table.
        /// </summary>
        public EncryptionSettingsContainer EncryptionSettings { get; set; } = new EncryptionSettingsContainer();

        /// <summary>A field name of the encrypted or deleted field lists as the configuration file gives it, without surrounding blanks.</summary>
        public string EncryptDecryptFieldName(string fieldName) => fieldName.Trim();

        /// <summary>
        /// Gets or sets the name of this laboratory fetched from the database's configuration table.
        /// </summary>
        public string LaboratoryName { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the code of this laboratory fetched from the database's configuration table.
        /// </summary>
        public string LaboratoryCode { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the country name associated with this laboratory as defined in the configuration table.
        /// </summary>
        public string CountryName { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the code associated with country code of this laboratory as it is defined in the configuration table.
        /// </summary>
        public string CountryCode { get; set; } = string.Empty;

        /// <summary>
        /// Holds the privacy options for protecting patient data. Each new container gets its own
        /// copies of the common field lists, a newly generated secret word, and a randomly chosen
        /// direction and size for the day shift.
        /// </summary>
        public class EncryptionSettingsContainer
        {
            /// <summary>
            /// The HashSet constructor copies the names, so adding or removing fields here leaves
            /// the shared common list unchanged; lookups use the default case-sensitive comparer,
            /// and duplicates in the source collapse into one entry.
            /// </summary>
            public HashSet<string> EncryptedFields { get; set; } = new HashSet<string>(DataProtectionConfiguration.CommonlyEncryptedFields.ToArray());
            /// <summary>
            /// Follows the same copying and comparison rules as EncryptedFields, applied to the
            /// commonly deleted fields.
            /// </summary>
            public HashSet<string> DeletedFields { get; set; } = new HashSet<string>(DataProtectionConfiguration.CommonlyDeletedFields.ToArray());
            /// <summary>
            /// A new GUID string is generated for each container, so unless a value is assigned,
            /// every instance starts with a different random secret word.
            /// </summary>
            public string SecretWord { get; set; } = Guid.NewGuid().ToString();
            /// <summary>
            /// Defaults to 12. HexadecimalProtectedValue starts false and
            /// IncludeUnderscoresInProtectedValue starts true.
            /// </summary>
            public int EncryptedFieldLength { get; set; } = 12;
            public bool HexadecimalProtectedValue { get; set; }
            public bool IncludeUnderscoresInProtectedValue { get; set; } = true;
            /// <summary>
            /// The defaults keep age as AgeInYears, delete the date of birth and leave other dates
            /// unchanged. These are string values from DataProtectionConfiguration, so the property
            /// type does not restrict what gets stored.
            /// </summary>
            public string AgeProtection { get; set; } = DataProtectionConfiguration.AgeProtectionOptions.AgeInYears;
            public string DateOfBirthProtection { get; set; } = DataProtectionConfiguration.DateProtectionOptions.Delete;
            public string OtherDateProtection { get; set; } = DataProtectionConfiguration.DateProtectionOptions.NoChange;
            /// <summary>
            /// This starts false, while AddDays and ShiftDays below still receive random defaults.
            /// </summary>
            public bool AddOrSubtractDays { get; set; }
            /// <summary>
            /// Random.Next(2) returns 0 or 1, so each new container gets AddDays true or false with
            /// even odds.
            /// </summary>
            public bool AddDays { get; set; } = new Random().Next(2) == 0;
            /// <summary>
            /// Random.Next(30, 3001) excludes its upper bound, so the default shift is a whole
            /// number from 30 to 3000 inclusive.
            /// </summary>
            public int ShiftDays { get; set; } = new Random().Next(30, 3001);
        }

        #endregion //Instance Properties
    }

    /// <summary>
    /// Represents the positions of fields in the CALNEVIO standard layout (calnevio.mdb).
    /// </summary>
    internal class CoreFieldPositions
    {
        #region Instance Properties

        /// <summary>
        /// Every public property in this class must be an int, because Initialize sets all of them
        /// by reflection to an int value; a property of another type would make SetValue throw.
        /// </summary>
        public int RowIndex { get; set; }
        public int PatientNumber { get; set; }
        public int FirstName { get; set; }
        public int MiddleName { get; set; }
        public int LastName { get; set; }
        /// <summary>
        /// Matched by the literal name FULL_NAME.
        /// </summary>
        public int FullName { get; set; }
        public int DateOfBirth { get; set; }
        public int Age { get; set; }
        public int AgeGroup { get; set; }
        public int Sex { get; set; }
        public int SpecimenDate { get; set; }
        /// <summary>
        /// Matched by the literal name TIME_SPEC.
        /// </summary>
        public int SpecimenTime { get; set; }
        public int SpecimenReceptionDate { get; set; }
        public int DateOfAdmission { get; set; }
        public int HospitalDay { get; set; }
        /// <summary>
        /// Matched by the literal name TIME_ADMIS.
        /// </summary>
        public int TimeOfAdmission { get; set; }
        public int Location { get; set; }
        public int Department { get; set; }
        public int Institution { get; set; }
        public int LocationType { get; set; }
        public int PatientType { get; set; }
        public int SpecimenNumber { get; set; }
        public int IsolateNumber { get; set; }
        public int SpecimenType { get; set; }
        public int SpecimenTypeNumber { get; set; }
        public int Organism { get; set; }
        public int OrganismType { get; set; }
        public int Origin { get; set; }
        public int BetaLactamase { get; set; }
        public int ESBL { get; set; }
        public int Carbapenemase { get; set; }
        public int InducibleClindamycin { get; set; }
        /// <summary>
        /// MRSA and VRE are matched by literal names, not by CommonFields constants.
        /// </summary>
        public int MRSA { get; set; }
        public int MrsaScreening { get; set; }
        public int VRE { get; set; }
        public int Comment { get; set; }
        public int Country { get; set; }
        public int Laboratory { get; set; }
        public int DateDataEntry { get; set; }
        public int SOLVORA_InfectionOrigin { get; set; }

        #endregion //Instance Properties

        #region Instance Methods

        /// <summary>
        /// Initializes the properties of this class to an invalid index value.
        /// </summary>
        /// <param name="startValue">The starting position for the fields.
        /// Pass zero if array has an element at 0,
        /// 0 or -1 if array does not have an element at zero.</param>
        /// <remarks>
        /// Typical usage is to pass startValue = 0 when accessing data tables and 
        /// startValue = 1 when accessing Access databases</remarks>
        public void Initialize(int startValue)
        {
            // GetProperties returns every public property, so any public property added to this
            // class is reset as well.
            Type coreFieldPositionsType = this.GetType();
            System.Reflection.PropertyInfo[] properties = coreFieldPositionsType.GetProperties();

            foreach (System.Reflection.PropertyInfo property in properties)
            {
                // The not-found marker is one below the first valid position: startValue 0 gives
                // -1 and startValue 1 gives 0, so a field that FindStandardFields never matches
                // keeps a value that cannot be a real position.
                property.SetValue(this, startValue - 1, null);
            }
        }

        /// <summary>
        /// Searches the data fields and sets the ordinal positions of the
        /// CALNEVIO standard layout fields.
        /// </summary>
        /// <param name="dataFields">The data fields of the layout.</param>
        /// <param name="startValue">The starting position for the fields.
        /// Pass zero if array has an element at 0,
        /// 0 or -1 if array does not have an element at zero.</param>
        /// <remarks>
        /// Typical usage is to pass startValue = 0 when accessing data tables and 
        /// startValue = 1 when accessing Access databases.</remarks>
        public void FindStandardFields(DataField[] dataFields, int startValue)
        {
            int currentPosition;

            // This reset is needed because the loop only writes positions it finds; without it,
            // positions from an earlier call on another layout would survive for fields missing
            // from this one.
            this.Initialize(startValue); // Initialize positions

            // Count() on an array equals its length. Starting at 1 means the loop visits indices 1
            // through length - 1, skipping only element 0. An empty array gives -1 here, so the
            // loop does not run and every position keeps its marker.
            int fieldsCount = dataFields.Count() - 1; // -1 to exclude the unique row identifier
            for (int i = 1; i <= fieldsCount; i++) // Index starts at 1 to skip unique row identifier
            {
                // Example: with startValue 1, the field at index 3 gets position 3; with
                // startValue 0 it gets 2. Any startValue other than 0, including -1, leaves the
                // position equal to the array index.
                currentPosition = i;

                // Adjust by -1 if the positions start at zero
                if (startValue == 0)
                {
                    currentPosition -= 1;
                }

                // A null dbName is compared as an empty string. Comparisons are ordinal and
                // case-sensitive, and only the first branch that matches runs.
                string fieldName = dataFields[i].dbName ?? "";

                if (fieldName == (DatabaseHelper.RowIndexColumnName ?? ""))
                {
                    // If the same name appears more than once in the list, the later index
                    // overwrites the earlier one, and this holds for every branch.
                    this.RowIndex = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.Age ?? ""))
                {
                    this.Age = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.AgeGroup ?? ""))
                {
                    this.AgeGroup = currentPosition;
                }
                else if (fieldName == (CommonFields.Microbiology.BetaLactamase ?? ""))
                {
                    this.BetaLactamase = currentPosition;
                }
                else if (fieldName == (CommonFields.Microbiology.CarbapenemResistance ?? ""))
                {
                    // The Carbapenemase position comes from the CarbapenemResistance field name,
                    // not from a field with a matching name.
                    this.Carbapenemase = currentPosition;
                }
                else if (fieldName == (CommonFields.Other.Comment ?? ""))
                {
                    this.Comment = currentPosition;
                }
                else if (fieldName == (CommonFields.Hidden.Country_A ?? ""))
                {
                    // Country is read from the Country_A field.
                    this.Country = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.DateOfBirth ?? ""))
                {
                    this.DateOfBirth = currentPosition;
                }
                else if (fieldName == (CommonFields.Location.DateOfAdmission ?? ""))
                {
                    this.DateOfAdmission = currentPosition;
                }
                else if (fieldName == "TIME_ADMIS")
                {
                    // Unlike most branches, this one matches a literal string, so changing that
                    // column's name means editing the string here. FULL_NAME, MRSA, VRE and
                    // TIME_SPEC below work the same way.
                    this.TimeOfAdmission = currentPosition;
                }
                else if (fieldName == (CommonFields.Hidden.DateOfDataEntry ?? ""))
                {
                    this.DateDataEntry = currentPosition;
                }
                else if (fieldName == (CommonFields.Location.Department ?? ""))
                {
                    this.Department = currentPosition;
                }
                else if (fieldName == (CommonFields.Microbiology.ESBL ?? ""))
                {
                    this.ESBL = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.FirstName ?? ""))
                {
                    this.FirstName = currentPosition;
                }
                else if (fieldName == "FULL_NAME")
                {
                    this.FullName = currentPosition;
                }
                else if (fieldName == (CommonFields.Specimen.HospitalDay ?? ""))
                {
                    this.HospitalDay = currentPosition;
                }
                else if (fieldName == (CommonFields.Microbiology.InducibleClindamycinResistance ?? ""))
                {
                    this.InducibleClindamycin = currentPosition;
                }
                else if (fieldName == (CommonFields.Location.Institution ?? ""))
                {
                    this.Institution = currentPosition;
                }
                else if (fieldName == (CommonFields.Hidden.IsolateNumber ?? ""))
                {
                    this.IsolateNumber = currentPosition;
                }
                else if (fieldName == (CommonFields.Hidden.Laboratory ?? ""))
                {
                    this.Laboratory = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.LastName ?? ""))
                {
                    this.LastName = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.MiddleName ?? ""))
                {
                    this.MiddleName = currentPosition;
                }
                else if (fieldName == "MRSA")
                {
                    this.MRSA = currentPosition;
                }
                else if (fieldName == (CommonFields.Microbiology.MrsaScreeningTest ?? ""))
                {
                    this.MrsaScreening = currentPosition;
                }
                else if (fieldName == "VRE")
                {
                    this.VRE = currentPosition;
                }
                else if (fieldName == (CommonFields.Microbiology.Organism ?? ""))
                {
                    this.Organism = currentPosition;
                }
                else if (fieldName == (CommonFields.Hidden.OrganismType ?? ""))
                {
                    this.OrganismType = currentPosition;
                }
                else if (fieldName == (CommonFields.Hidden.Origin ?? ""))
                {
                    this.Origin = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.PatientID ?? ""))
                {
                    this.PatientNumber = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.PatientType ?? ""))
                {
                    this.PatientType = currentPosition;
                }
                else if (fieldName == (CommonFields.Origin.Sex ?? ""))
                {
                    this.Sex = currentPosition;
                }
                else if (fieldName == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""))
                {
                    this.SpecimenTypeNumber = currentPosition;
                }
                else if (fieldName == (CommonFields.Specimen.SpecimenDate ?? ""))
                {
                    this.SpecimenDate = currentPosition;
                }
                else if (fieldName == "TIME_SPEC")
                {
                    this.SpecimenTime = currentPosition;
                }
                else if (fieldName == (CommonFields.Specimen.SpecimenNumber ?? ""))
                {
                    this.SpecimenNumber = currentPosition;
                }
                else if (fieldName == (CommonFields.Specimen.SpecimenType ?? ""))
                {
                    this.SpecimenType = currentPosition;
                }
                else if (fieldName == (CommonFields.Location.Ward ?? ""))
                {
                    // Location takes the position of the Ward field.
                    this.Location = currentPosition;
                }
                else if (fieldName == (CommonFields.Location.WardType ?? ""))
                {
                    // LocationType takes the position of the WardType field.
                    this.LocationType = currentPosition;
                }
                else if (fieldName == (CommonFields.Location.InfectionOrigin ?? ""))
                {
                    // SOLVORA_InfectionOrigin takes the position of the InfectionOrigin field.
                    this.SOLVORA_InfectionOrigin = currentPosition;
                }
                else if (fieldName == (CommonFields.Specimen.DateReceived ?? ""))
                {
                    // SpecimenReceptionDate takes the position of the DateReceived field; this is
                    // the last branch, and unrecognized names change nothing.
                    this.SpecimenReceptionDate = currentPosition;
                }
            }
        }

        #endregion //Instance Methods
    }
}
