/*
 * Carries one laboratory's configuration: identity and country, lab kinds, breakpoint and
 * expert-rule settings, cluster field names, code-list details and data-protection options. Most
 * settings are properties over private fields, with string fields starting as string.Empty and
 * value fields at their defaults. Data protection lives in the nested EncryptionSettingsContainer,
 * which each LaboratoryInfo creates for itself. That container copies the common encrypted and
 * deleted field lists, and draws a new GUID secret word and a random date shift from a
 * cryptographic generator.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using TorroTec;

namespace CALNEVIO
{
    internal class LaboratoryInfo
    {
        /// <summary>
        /// String fields start as string.Empty, so a new instance returns empty text rather than
        /// null from these properties; the setters still accept null.
        /// </summary>
        private string configurationFile_tsk = string.Empty;
        private string configFileVersion_tsk = string.Empty;
        /// <summary>
        /// Value-type fields have no initializer, so DefaultTestMethod and CodeListCodePage start
        /// at 0 and every bool flag starts false.
        /// </summary>
        private int defaultTestMethod_tsk;
        private bool humanLab_tsk;
        private bool animalLab_tsk;
        private bool foodLab_tsk;
        private bool environmentalLab_tsk;
        private string supplementalDataFieldList_tsk = string.Empty;
        private bool caliper_tsk;
        private string countryName_tsk = string.Empty;
        private string countryCode_tsk = string.Empty;
        private string laboratoryName_tsk = string.Empty;
        private string laboratoryCode_tsk = string.Empty;
        private string caliperPort_tsk = string.Empty;
        private bool glassMode_tsk;
        private bool eGASP_Mode_tsk;
        private string breakpointReference_tsk = string.Empty;
        private string clusterWard2DaysPriorField_tsk = string.Empty;
        private string clusterSecondaryPatientIDField_tsk = string.Empty;
        private string clusterIsolateIDField_tsk = string.Empty;
        private string clusterEncounterIDField_tsk = string.Empty;
        private string clusterOriginalInstitutionCode_tsk = string.Empty;
        private bool clusterIsolateIDVariesOnRefinalization_tsk;
        private int codeListCodePage_tsk;
        private string codeListFileOrigin_tsk = string.Empty;
        public string ConfigurationFile
        {
            get
            {
                return configurationFile_tsk;
            }

            set
            {
                configurationFile_tsk = value;
            }
        }

        public string ConfigFileVersion
        {
            get
            {
                return configFileVersion_tsk;
            }

            set
            {
                configFileVersion_tsk = value;
            }
        }

        public int DefaultTestMethod
        {
            get
            {
                return defaultTestMethod_tsk;
            }

            set
            {
                defaultTestMethod_tsk = value;
            }
        }

        public bool HumanLab
        {
            get
            {
                return humanLab_tsk;
            }

            set
            {
                humanLab_tsk = value;
            }
        }

        public bool AnimalLab
        {
            get
            {
                return animalLab_tsk;
            }

            set
            {
                animalLab_tsk = value;
            }
        }

        public bool FoodLab
        {
            get
            {
                return foodLab_tsk;
            }

            set
            {
                foodLab_tsk = value;
            }
        }

        public bool EnvironmentalLab
        {
            get
            {
                return environmentalLab_tsk;
            }

            set
            {
                environmentalLab_tsk = value;
            }
        }

        public string SupplementalDataFieldList
        {
            get
            {
                return supplementalDataFieldList_tsk;
            }

            set
            {
                supplementalDataFieldList_tsk = value;
            }
        }

        public bool Caliper
        {
            get
            {
                return caliper_tsk;
            }

            set
            {
                caliper_tsk = value;
            }
        }

        public string CountryName
        {
            get
            {
                return countryName_tsk;
            }

            set
            {
                countryName_tsk = value;
            }
        }

        public string CountryCode
        {
            get
            {
                return countryCode_tsk;
            }

            set
            {
                countryCode_tsk = value;
            }
        }

        public string LaboratoryName
        {
            get
            {
                return laboratoryName_tsk;
            }

            set
            {
                laboratoryName_tsk = value;
            }
        }

        public string LaboratoryCode
        {
            get
            {
                return laboratoryCode_tsk;
            }

            set
            {
                laboratoryCode_tsk = value;
            }
        }

        public string CaliperPort
        {
            get
            {
                return caliperPort_tsk;
            }

            set
            {
                caliperPort_tsk = value;
            }
        }

        public bool GlassMode
        {
            get
            {
                return glassMode_tsk;
            }

            set
            {
                glassMode_tsk = value;
            }
        }

        public bool EGASP_Mode
        {
            get
            {
                return eGASP_Mode_tsk;
            }

            set
            {
                eGASP_Mode_tsk = value;
            }
        }

        public string BreakpointReference
        {
            get
            {
                return breakpointReference_tsk;
            }

            set
            {
                breakpointReference_tsk = value;
            }
        }

        /// <summary>
        /// Public field that starts as the shared empty array from Array.Empty, so it can be
        /// enumerated without a null check. To add rule set names, replace the whole array, since
        /// the empty array has no slots.
        /// </summary>
        public string[] PredefinedExpertRuleSets = Array.Empty<string>();

        public string ClusterWard2DaysPriorField
        {
            get
            {
                return clusterWard2DaysPriorField_tsk;
            }

            set
            {
                clusterWard2DaysPriorField_tsk = value;
            }
        }

        public string ClusterSecondaryPatientIDField
        {
            get
            {
                return clusterSecondaryPatientIDField_tsk;
            }

            set
            {
                clusterSecondaryPatientIDField_tsk = value;
            }
        }

        public string ClusterIsolateIDField
        {
            get
            {
                return clusterIsolateIDField_tsk;
            }

            set
            {
                clusterIsolateIDField_tsk = value;
            }
        }

        public string ClusterEncounterIDField
        {
            get
            {
                return clusterEncounterIDField_tsk;
            }

            set
            {
                clusterEncounterIDField_tsk = value;
            }
        }

        public string ClusterOriginalInstitutionCode
        {
            get
            {
                return clusterOriginalInstitutionCode_tsk;
            }

            set
            {
                clusterOriginalInstitutionCode_tsk = value;
            }
        }

        public bool ClusterIsolateIDVariesOnRefinalization
        {
            get
            {
                return clusterIsolateIDVariesOnRefinalization_tsk;
            }

            set
            {
                clusterIsolateIDVariesOnRefinalization_tsk = value;
            }
        }

        public int CodeListCodePage
        {
            get
            {
                return codeListCodePage_tsk;
            }

            set
            {
                codeListCodePage_tsk = value;
            }
        }

        public string CodeListFileOrigin
        {
            get
            {
                return codeListFileOrigin_tsk;
            }

            set
            {
                codeListFileOrigin_tsk = value;
            }
        }

        /// <summary>
        /// The initializer runs for each LaboratoryInfo, so every instance gets its own container
        /// with its own random secret word and date shift. Assigning another container swaps all of
        /// these settings together.
        /// </summary>
        public EncryptionSettingsContainer EncryptionSettings { get; set; } = new EncryptionSettingsContainer();

        /// <summary>
        /// Nested settings class whose defaults all come from its own field and property
        /// initializers, which run in declaration order each time a container is created.
        /// </summary>
        public class EncryptionSettingsContainer
        {

            /// <summary>
            /// Copies DataProtectionConfiguration.CommonlyEncryptedFields into a new HashSet per
            /// container, so adding or removing names here leaves the common list unchanged. The
            /// default string comparer makes lookups ordinal and case-sensitive, and duplicate
            /// names collapse to one entry.
            /// </summary>
            private HashSet<string> encryptedFields_tsk = new HashSet<string>(DataProtectionConfiguration.CommonlyEncryptedFields.ToArray());
            public HashSet<string> EncryptedFields
            {
                get
                {
                    return encryptedFields_tsk;
                }

                set
                {
                    encryptedFields_tsk = value;
                }
            }

            /// <summary>
            /// Same copy rule for the deleted-field list: each container edits its own set,
            /// starting from DataProtectionConfiguration.CommonlyDeletedFields.
            /// </summary>
            private HashSet<string> deletedFields_tsk = new HashSet<string>(DataProtectionConfiguration.CommonlyDeletedFields.ToArray());
            public HashSet<string> DeletedFields
            {
                get
                {
                    return deletedFields_tsk;
                }

                set
                {
                    deletedFields_tsk = value;
                }
            }

            /// <summary>
            /// A new GUID string per container, so two containers created separately start with
            /// different secret words.
            /// </summary>
            public string SecretWord { get; set; } = Guid.NewGuid().ToString();
            public int EncryptedFieldLength { get; set; } = 12;
            public bool IncludeUnderscoresInProtectedValue { get; set; } = true;
            public bool HexadecimalProtectedValue { get; set; } = false;
            /// <summary>
            /// The three protection choices default to the AgeInYears, Delete and NoChange option
            /// values from DataProtectionConfiguration.
            /// </summary>
            public string AgeProtection { get; set; } = DataProtectionConfiguration.AgeProtectionOptions.AgeInYears;
            public string DateOfBirthProtection { get; set; } = DataProtectionConfiguration.DateProtectionOptions.Delete;
            public string OtherDateProtection { get; set; } = DataProtectionConfiguration.DateProtectionOptions.NoChange;
            /// <summary>
            /// NextSecureInt(0, 2) returns 0 or 1 with equal chance, because 2 divides 2^32 evenly,
            /// so AddDays is true for about half of new containers.
            /// </summary>
            public bool AddDays { get; set; } = NextSecureInt(0, 2) == 0; // randomly either adds days (if true) or subtracts days (if false) to generate shifted dates
            public bool AddOrSubtractDays { get; set; } = false;
            /// <summary>
            /// maxValue is exclusive, so the shift is 30 to 3000 days inclusive; it is drawn once
            /// per container and stays fixed unless assigned.
            /// </summary>
            public int ShiftDays { get; set; } = NextSecureInt(30, 3001); // randomly select number of days for shifting dates; range prevents the shifted dates from being in the distant past or the distant future

            /// <summary>
            /// Returns a value from minValue up to but not including maxValue. Four random bytes
            /// are read as an unsigned 32-bit number, and its remainder by the range width is added
            /// to minValue. Example: for (30, 3001) the width is 2971, so a remainder of 0 gives 30
            /// and a remainder of 2970 gives 3000. maxValue must be greater than minValue; equal
            /// values make the width 0, and the % throws DivideByZeroException.
            /// </summary>
            private static int NextSecureInt(int minValue, int maxValue)
            {
                byte[] buffer = new byte[4];
                // Each call creates its own generator and disposes of it through using once the
                // four bytes are filled.
                using (var generator = new RNGCryptoServiceProvider())
                {
                    generator.GetBytes(buffer);
                }

                // The remainder is always below the width, so the cast to int cannot overflow
                // while the width stays within int range, as it does for both calls here.
                return minValue + (int)(BitConverter.ToUInt32(buffer, 0) % (uint)(maxValue - minValue));
            }
        }

        /// <summary>
        /// Unset DateTime properties read DateTime.MinValue, and unset years and revision numbers
        /// read 0, since none of these fields has an initializer.
        /// </summary>
        private DateTime legacyBreakpointsNotificationDate_tsk;
        public DateTime LegacyBreakpointsNotificationDate
        {
            get
            {
                return legacyBreakpointsNotificationDate_tsk;
            }

            set
            {
                legacyBreakpointsNotificationDate_tsk = value;
            }
        }

        private int legacyBreakpointsNotificationYear_tsk;

        public int LegacyBreakpointsNotificationYear
        {
            get
            {
                return legacyBreakpointsNotificationYear_tsk;
            }

            set
            {
                legacyBreakpointsNotificationYear_tsk = value;
            }
        }

        private int legacyBreakpointsNotificationRevisionNumber_tsk;

        public int LegacyBreakpointsNotificationRevisionNumber
        {
            get
            {
                return legacyBreakpointsNotificationRevisionNumber_tsk;
            }

            set
            {
                legacyBreakpointsNotificationRevisionNumber_tsk = value;
            }
        }

        /// <summary>
        /// UseDynamicBreakpoints starts false, and the dynamic date and year properties below keep
        /// their defaults until they are assigned.
        /// </summary>
        private bool useDynamicBreakpoints_tsk;
        public bool UseDynamicBreakpoints
        {
            get
            {
                return useDynamicBreakpoints_tsk;
            }

            set
            {
                useDynamicBreakpoints_tsk = value;
            }
        }

        private DateTime dynamicBreakpointsNotificationDate_tsk;
        public DateTime DynamicBreakpointsNotificationDate
        {
            get
            {
                return dynamicBreakpointsNotificationDate_tsk;
            }

            set
            {
                dynamicBreakpointsNotificationDate_tsk = value;
            }
        }

        private DateTime dynamicBreakpointsRecommendationDate_tsk;
        public DateTime DynamicBreakpointsRecommendationDate
        {
            get
            {
                return dynamicBreakpointsRecommendationDate_tsk;
            }

            set
            {
                dynamicBreakpointsRecommendationDate_tsk = value;
            }
        }

        private int dynamicBreakpointsNotificationYear_tsk;

        public int DynamicBreakpointsNotificationYear
        {
            get
            {
                return dynamicBreakpointsNotificationYear_tsk;
            }

            set
            {
                dynamicBreakpointsNotificationYear_tsk = value;
            }
        }

        private int dynamicBreakpointsRecommendationYear_tsk;

        public int DynamicBreakpointsRecommendationYear
        {
            get
            {
                return dynamicBreakpointsRecommendationYear_tsk;
            }

            set
            {
                dynamicBreakpointsRecommendationYear_tsk = value;
            }
        }

        /// <summary>
        /// Auto-property without an initializer, so it holds its type's default until a caller
        /// assigns a configuration.
        /// </summary>
        public AMR_Engine.InterpretationConfiguration AMR_EngineConfig
        {
            get;
            set;
        }
    }
}
