/*
 * Records the position of each standard data field within an array of TorroTec.DataField
 * descriptors. FindStandardFields first calls Initialize, which uses reflection to set every
 * public property to startValue - 1. It then walks the array, compares each element's dbName with
 * known field names, and stores the element's position in the matching property. With startValue
 * 0, absent fields read -1 and element i is stored as i - 1; with startValue 1, absent fields read
 * 0 and element i is stored as i. For those two start values a found position is never below
 * startValue, so comparing a property with startValue - 1 shows whether the field was present.
 */
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// Holds column/row indices from which data will be extracted for processing.
    /// </summary>
    internal class CoreFieldPositions
    {
        // Column positions


        private int rowIndexField;

        /// <summary>
        /// Position of the element whose dbName equals DatabaseHelper.RowIndexColumnName. It is the
        /// one key here taken from DatabaseHelper instead of CommonFields or a literal, and
        /// Initialize resets it along with every other property.
        /// </summary>
        public int RowIndex
        {
            get
            {
                return rowIndexField;
            }

            set
            {
                rowIndexField = value;
            }
        }

        private int PatientNumber_tsk;

        /// <summary>
        /// Filled from the element named by CommonFields.Origin.PatientID, so search for PatientID
        /// rather than PatientNumber when tracing which column lands here.
        /// </summary>
        public int PatientNumber
        {
            get
            {
                return PatientNumber_tsk;
            }

            set
            {
                PatientNumber_tsk = value;
            }
        }

        private int FirstName_tsk;

        /// <summary>
        /// FirstName, MiddleName and LastName each come from their own CommonFields.Origin key and
        /// are found independently of FullName.
        /// </summary>
        public int FirstName
        {
            get
            {
                return FirstName_tsk;
            }

            set
            {
                FirstName_tsk = value;
            }
        }

        private int MiddleName_tsk;

        public int MiddleName
        {
            get
            {
                return MiddleName_tsk;
            }

            set
            {
                MiddleName_tsk = value;
            }
        }

        private int LastName_tsk;

        public int LastName
        {
            get
            {
                return LastName_tsk;
            }

            set
            {
                LastName_tsk = value;
            }
        }

        private int FullName_tsk;

        /// <summary>
        /// Matched against the literal name FULL_NAME instead of a CommonFields constant, so a
        /// change to field naming elsewhere does not reach this mapping.
        /// </summary>
        public int FullName
        {
            get
            {
                return FullName_tsk;
            }

            set
            {
                FullName_tsk = value;
            }
        }

        private int DateOfBirth_tsk;

        public int DateOfBirth
        {
            get
            {
                return DateOfBirth_tsk;
            }

            set
            {
                DateOfBirth_tsk = value;
            }
        }

        private int Age_tsk;

        /// <summary>
        /// Age and AgeGroup come from separate CommonFields.Origin keys, so an input may supply
        /// either, both or neither, and each is tracked on its own.
        /// </summary>
        public int Age
        {
            get
            {
                return Age_tsk;
            }

            set
            {
                Age_tsk = value;
            }
        }

        private int AgeGroup_tsk;

        public int AgeGroup
        {
            get
            {
                return AgeGroup_tsk;
            }

            set
            {
                AgeGroup_tsk = value;
            }
        }

        private int Sex_tsk;

        public int Sex
        {
            get
            {
                return Sex_tsk;
            }

            set
            {
                Sex_tsk = value;
            }
        }

        private int SpecimenDate_tsk;

        public int SpecimenDate
        {
            get
            {
                return SpecimenDate_tsk;
            }

            set
            {
                SpecimenDate_tsk = value;
            }
        }

        private int SpecimenTime_tsk;

        /// <summary>
        /// Matched against the literal name TIME_SPEC, not a CommonFields constant, unlike
        /// SpecimenDate, which uses CommonFields.Specimen.SpecimenDate.
        /// </summary>
        public int SpecimenTime
        {
            get
            {
                return SpecimenTime_tsk;
            }

            set
            {
                SpecimenTime_tsk = value;
            }
        }

        private int SpecimenReceptionDate_tsk;

        /// <summary>
        /// Index of the data field containing the date the specimen was received
        /// in the laboratory.
        /// </summary>
        public int SpecimenReceptionDate
        {
            get
            {
                return SpecimenReceptionDate_tsk;
            }

            set
            {
                SpecimenReceptionDate_tsk = value;
            }
        }

        private int DateOfAdmission_tsk;

        public int DateOfAdmission
        {
            get
            {
                return DateOfAdmission_tsk;
            }

            set
            {
                DateOfAdmission_tsk = value;
            }
        }

        private int HospitalDay_tsk;

        /// <summary>
        /// Filled from CommonFields.Specimen.HospitalDay, which sits in the Specimen group rather
        /// than the Location group that supplies the admission date.
        /// </summary>
        public int HospitalDay
        {
            get
            {
                return HospitalDay_tsk;
            }

            set
            {
                HospitalDay_tsk = value;
            }
        }

        private int TimeOfAdmission_tsk;

        /// <summary>
        /// Matched against the literal name TIME_ADMIS, while DateOfAdmission uses
        /// CommonFields.Location.DateOfAdmission; the two lookups are independent, so either can be
        /// found without the other.
        /// </summary>
        public int TimeOfAdmission
        {
            get
            {
                return TimeOfAdmission_tsk;
            }

            set
            {
                TimeOfAdmission_tsk = value;
            }
        }

        private int Location_tsk;

        /// <summary>
        /// Filled from CommonFields.Location.Ward, and LocationType from
        /// CommonFields.Location.WardType, so these property names do not follow the field names.
        /// </summary>
        public int Location
        {
            get
            {
                return Location_tsk;
            }

            set
            {
                Location_tsk = value;
            }
        }

        private int Department_tsk;

        public int Department
        {
            get
            {
                return Department_tsk;
            }

            set
            {
                Department_tsk = value;
            }
        }

        private int Institution_tsk;

        /// <summary>
        /// Filled from CommonFields.Location.Institution; Department also comes from the
        /// CommonFields.Location group.
        /// </summary>
        public int Institution
        {
            get
            {
                return Institution_tsk;
            }

            set
            {
                Institution_tsk = value;
            }
        }

        private int LocationType_tsk;

        public int LocationType
        {
            get
            {
                return LocationType_tsk;
            }

            set
            {
                LocationType_tsk = value;
            }
        }

        private int PatientType_tsk;

        public int PatientType
        {
            get
            {
                return PatientType_tsk;
            }

            set
            {
                PatientType_tsk = value;
            }
        }

        /// <summary>
        /// Backing field for SpecimenNumber despite the Temp prefix. Both Initialize and
        /// FindStandardFields write it through that property's setter.
        /// </summary>
        private int TempSpecimenNumber_tsk;

        public int SpecimenNumber
        {
            get
            {
                return TempSpecimenNumber_tsk;
            }

            set
            {
                TempSpecimenNumber_tsk = value;
            }
        }

        private int IsolateNumber_tsk;

        public int IsolateNumber
        {
            get
            {
                return IsolateNumber_tsk;
            }

            set
            {
                IsolateNumber_tsk = value;
            }
        }

        private int SpecimenType_tsk;

        public int SpecimenType
        {
            get
            {
                return SpecimenType_tsk;
            }

            set
            {
                SpecimenType_tsk = value;
            }
        }

        private int SpecimenTypeNumber_tsk;

        /// <summary>
        /// Filled from CommonFields.Hidden.SpecimenTypeNumeric, a separate key from the
        /// CommonFields.Specimen.SpecimenType name that fills SpecimenType, so the two can hold
        /// different positions.
        /// </summary>
        public int SpecimenTypeNumber
        {
            get
            {
                return SpecimenTypeNumber_tsk;
            }

            set
            {
                SpecimenTypeNumber_tsk = value;
            }
        }

        private int Organism_tsk;

        /// <summary>
        /// Organism comes from CommonFields.Microbiology.Organism, while OrganismType comes from
        /// CommonFields.Hidden.OrganismType, so either can be found without the other.
        /// </summary>
        public int Organism
        {
            get
            {
                return Organism_tsk;
            }

            set
            {
                Organism_tsk = value;
            }
        }

        private int OrganismType_tsk;

        public int OrganismType
        {
            get
            {
                return OrganismType_tsk;
            }

            set
            {
                OrganismType_tsk = value;
            }
        }

        private int Origin_tsk;

        /// <summary>
        /// Filled from CommonFields.Hidden.Origin, not from the CommonFields.Origin group that
        /// supplies Age, Sex, the name parts and the patient ID.
        /// </summary>
        public int Origin
        {
            get
            {
                return Origin_tsk;
            }

            set
            {
                Origin_tsk = value;
            }
        }

        private int BetaLactamase_tsk;

        public int BetaLactamase
        {
            get
            {
                return BetaLactamase_tsk;
            }

            set
            {
                BetaLactamase_tsk = value;
            }
        }

        private int ESBL_tsk;

        public int ESBL
        {
            get
            {
                return ESBL_tsk;
            }

            set
            {
                ESBL_tsk = value;
            }
        }

        private int Carbapenemase_tsk;

        /// <summary>
        /// Filled from CommonFields.Microbiology.CarbapenemResistance; the property name differs
        /// from the field name.
        /// </summary>
        public int Carbapenemase
        {
            get
            {
                return Carbapenemase_tsk;
            }

            set
            {
                Carbapenemase_tsk = value;
            }
        }

        private int InducibleClindamycin_tsk;

        /// <summary>
        /// Filled from CommonFields.Microbiology.InducibleClindamycinResistance, stored under a
        /// shorter property name.
        /// </summary>
        public int InducibleClindamycin
        {
            get
            {
                return InducibleClindamycin_tsk;
            }

            set
            {
                InducibleClindamycin_tsk = value;
            }
        }

        private int MRSA_tsk;

        public int MRSA
        {
            get
            {
                return MRSA_tsk;
            }

            set
            {
                MRSA_tsk = value;
            }
        }

        private int MrsaScreening_tsk;

        /// <summary>
        /// Filled from CommonFields.Microbiology.MrsaScreeningTest, while MRSA takes
        /// CommonFields.Microbiology.MRSA; the two positions are tracked separately.
        /// </summary>
        public int MrsaScreening
        {
            get
            {
                return MrsaScreening_tsk;
            }

            set
            {
                MrsaScreening_tsk = value;
            }
        }

        private int VRE_tsk;

        public int VRE
        {
            get
            {
                return VRE_tsk;
            }

            set
            {
                VRE_tsk = value;
            }
        }

        private int Comment_tsk;

        public int Comment
        {
            get
            {
                return Comment_tsk;
            }

            set
            {
                Comment_tsk = value;
            }
        }

        private int Country_tsk;

        /// <summary>
        /// Filled from CommonFields.Hidden.Country_A; Country, Laboratory, DateDataEntry and
        /// IsolateNumber all come from the CommonFields.Hidden group.
        /// </summary>
        public int Country
        {
            get
            {
                return Country_tsk;
            }

            set
            {
                Country_tsk = value;
            }
        }

        private int Laboratory_tsk;

        public int Laboratory
        {
            get
            {
                return Laboratory_tsk;
            }

            set
            {
                Laboratory_tsk = value;
            }
        }

        private int DateDataEntry_tsk;

        /// <summary>
        /// Filled from CommonFields.Hidden.DateOfDataEntry.
        /// </summary>
        public int DateDataEntry
        {
            get
            {
                return DateDataEntry_tsk;
            }

            set
            {
                DateDataEntry_tsk = value;
            }
        }

        private int SOLVORA_InfectionOrigin_tsk;

        /// <summary>
        /// Filled from CommonFields.Location.InfectionOrigin, a different key from the
        /// CommonFields.Hidden.Origin used for Origin.
        /// </summary>
        public int SOLVORA_InfectionOrigin
        {
            get
            {
                return SOLVORA_InfectionOrigin_tsk;
            }

            set
            {
                SOLVORA_InfectionOrigin_tsk = value;
            }
        }

        // Working with a class that has a lot of properties presents a
        // challenge when all the properties need to be set to `-1`. This is
        // often useful when one needs to determine if a needed data field is
        // present in the incoming Excel worksheet.

        /// <summary>
        /// Initializes all properties to a value, the `startValue`, minus one.
        /// By default, they are set to `-1`, which is helpful when determining
        /// if a data field, such as age or sex, is absent from an incoming
        /// Excel work-sheet.
        /// </summary>
        /// <param name="startValue">
        /// Initializes all properties to a numeric value that is one number
        /// less than `startValue`.
        /// </param>
        public void Initialize(int startValue)
        {
            // GetProperties() with no binding flags returns every public property, so any public
            // property later added to this class is reset as well. Each such property must have a
            // setter that accepts an int, or SetValue throws. The null argument means the property
            // takes no index. Example: startValue 0 sets all of them to -1, and startValue 1 sets
            // all of them to 0.
            foreach (System.Reflection.PropertyInfo p in GetType().GetProperties())
                p.SetValue(this, startValue - 1, null);
        }

        /// <summary>
        /// Using a a set of standard data fields, this routine identifies where
        /// in the sequence of `dataFields` array are the standard data fields.
        /// </summary>
        /// <remarks>
        /// Note that the property `IsolateNumber` is assigned the value `d`
        /// which is the array index.
        /// </remarks>
        public void FindStandardFields(TorroTec.DataField[] dataFields, int startValue)
        {
            // initialize all known values to `startValue - 1`
            Initialize(startValue);
            // The loop starts at element 1, so dataFields[0] is never compared, and Count() - 1
            // with <= reaches the last element. An array of zero or one element leaves every
            // property at startValue - 1. A null dataFields makes Count() throw
            // ArgumentNullException after Initialize has already reset the properties.
            for (int i = 1, loopTo = dataFields.Count() - 1; i <= loopTo; i++)
            {
                // d is the position recorded for a match: element i gives i - 1 when startValue is
                // 0, and i for any other startValue. Example: a Sex field at dataFields[4] gives
                // Sex = 3 with startValue 0 and Sex = 4 with startValue 1.
                int d = i;
                if (startValue == 0)
                    d -= 1;
                // dbName and every key below are coalesced with ??, so each == is an ordinal,
                // case-sensitive comparison of non-null strings. A name that differs from a key
                // only in letter case matches nothing.
                string fieldName = dataFields[i].dbName ?? "";
                // The chain is tested from top to bottom and stops at the first match, so if two
                // keys ever held the same name, only the earlier property would be set. When
                // several elements share one name, each later element overwrites the earlier
                // position, leaving the last one.
                if (fieldName == (DatabaseHelper.RowIndexColumnName ?? ""))
                {
                    RowIndex = d;
                }
                else if (fieldName == (CommonFields.Origin.Age ?? ""))
                {
                    Age = d;
                }
                else if (fieldName == (CommonFields.Origin.AgeGroup ?? ""))
                {
                    AgeGroup = d;
                }
                else if (fieldName == (CommonFields.Microbiology.BetaLactamase ?? ""))
                {
                    BetaLactamase = d;
                }
                else if (fieldName == (CommonFields.Microbiology.CarbapenemResistance ?? ""))
                {
                    Carbapenemase = d;
                }
                else if (fieldName == (CommonFields.Other.Comment ?? ""))
                {
                    Comment = d;
                }
                else if (fieldName == (CommonFields.Hidden.Country_A ?? ""))
                {
                    Country = d;
                }
                else if (fieldName == (CommonFields.Origin.DateOfBirth ?? ""))
                {
                    DateOfBirth = d;
                }
                else if (fieldName == (CommonFields.Location.DateOfAdmission ?? ""))
                {
                    DateOfAdmission = d;
                }
                else if (fieldName == "TIME_ADMIS")
                {
                    TimeOfAdmission = d;
                }
                else if (fieldName == (CommonFields.Hidden.DateOfDataEntry ?? ""))
                {
                    DateDataEntry = d;
                }
                else if (fieldName == (CommonFields.Location.Department ?? ""))
                {
                    Department = d;
                }
                else if (fieldName == (CommonFields.Microbiology.ESBL ?? ""))
                {
                    ESBL = d;
                }
                else if (fieldName == (CommonFields.Origin.FirstName ?? ""))
                {
                    FirstName = d;
                }
                else if (fieldName == "FULL_NAME")
                {
                    FullName = d;
                }
                else if (fieldName == (CommonFields.Specimen.HospitalDay ?? ""))
                {
                    HospitalDay = d;
                }
                else if (fieldName == (CommonFields.Microbiology.InducibleClindamycinResistance ?? ""))
                {
                    InducibleClindamycin = d;
                }
                else if (fieldName == (CommonFields.Location.Institution ?? ""))
                {
                    Institution = d;
                }
                else if (fieldName == (CommonFields.Hidden.IsolateNumber ?? ""))
                {
                    IsolateNumber = d;
                }
                else if (fieldName == (CommonFields.Hidden.Laboratory ?? ""))
                {
                    Laboratory = d;
                }
                else if (fieldName == (CommonFields.Origin.LastName ?? ""))
                {
                    LastName = d;
                }
                else if (fieldName == (CommonFields.Origin.MiddleName ?? ""))
                {
                    MiddleName = d;
                }
                else if (fieldName == (CommonFields.Microbiology.MRSA ?? ""))
                {
                    MRSA = d;
                }
                else if (fieldName == (CommonFields.Microbiology.MrsaScreeningTest ?? ""))
                {
                    MrsaScreening = d;
                }
                else if (fieldName == (CommonFields.Microbiology.VRE ?? ""))
                {
                    VRE = d;
                }
                else if (fieldName == (CommonFields.Microbiology.Organism ?? ""))
                {
                    Organism = d;
                }
                else if (fieldName == (CommonFields.Hidden.OrganismType ?? ""))
                {
                    OrganismType = d;
                }
                else if (fieldName == (CommonFields.Hidden.Origin ?? ""))
                {
                    Origin = d;
                }
                else if (fieldName == (CommonFields.Origin.PatientID ?? ""))
                {
                    PatientNumber = d;
                }
                else if (fieldName == (CommonFields.Origin.PatientType ?? ""))
                {
                    PatientType = d;
                }
                else if (fieldName == (CommonFields.Origin.Sex ?? ""))
                {
                    Sex = d;
                }
                else if (fieldName == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""))
                {
                    SpecimenTypeNumber = d;
                }
                else if (fieldName == (CommonFields.Specimen.SpecimenDate ?? ""))
                {
                    SpecimenDate = d;
                }
                else if (fieldName == "TIME_SPEC")
                {
                    SpecimenTime = d;
                }
                else if (fieldName == (CommonFields.Specimen.SpecimenNumber ?? ""))
                {
                    SpecimenNumber = d;
                }
                else if (fieldName == (CommonFields.Specimen.SpecimenType ?? ""))
                {
                    SpecimenType = d;
                }
                else if (fieldName == (CommonFields.Location.Ward ?? ""))
                {
                    Location = d;
                }
                else if (fieldName == (CommonFields.Location.WardType ?? ""))
                {
                    LocationType = d;
                }
                else if (fieldName == (CommonFields.Location.InfectionOrigin ?? ""))
                {
                    SOLVORA_InfectionOrigin = d;
                }
                else if (fieldName == (CommonFields.Specimen.DateReceived ?? ""))
                {
                    // Filled from CommonFields.Specimen.DateReceived. An element whose name
                    // matches none of the keys falls past this last branch and changes no
                    // property.
                    SpecimenReceptionDate = d;
                }
            }
        }
    }
}
