/*
 * Formats one human isolate for AMRIS, tagged with origin type "h". The base class fills the
 * shared fields; this class adds the patient (subject_id, hashed) and gender after them.
 */
namespace CALNEVIO.AMRIS
{
    using System.Collections.Generic;
    using System.Data;
    using TorroTec;

    internal class HumanRecord : AMRIS_RecordBase
    {
        #region Constructors

        /// <summary>
        /// Constructor override, calls base constructor.
        /// </summary>
        public HumanRecord() : base()
        {
        }

        #endregion Constructors

        #region Properties - Protected Override

        /// <summary>
        /// Origin type code this subclass hands to the base class.
        /// </summary>
        protected override string OriginType { get; } = "h";


        #endregion Properties - Protected Override

        #region Methods - Protected Override

        private string _subjectID;
        /// <summary>
        /// Hashed like specimen_id, so no patient identifier leaves the laboratory.
        /// </summary>
        public string subject_id
        {
            get => string.IsNullOrWhiteSpace(_subjectID) ? string.Empty : AMRIS_Hasher.HashString(_subjectID, AMRIS_DataFields.subject_id.MaxLength);
            set { _subjectID = value; }
        }

        private string _gender;
        public string gender
        {
            get => AMRIS_DataFields.gender.MapToExportCode(_gender);
            set { _gender = value; }
        }

        private static string ReadSpecificField(ExportDataFieldMap field, IDataReader reader, Dictionary<string, int> readerDataFields)
        {
            return readerDataFields.ContainsKey(field.CALNEVIO_Name) ? reader[readerDataFields[field.CALNEVIO_Name]].NullSafeString() : null;
        }

        /// <summary>
        /// Reads the columns that only this record type exports; a column missing from the listing
        /// leaves its value blank (or the unknown code, for coded fields).
        /// </summary>
        protected override void PopulateExportSpecificIsolateFields(
                IDataReader measurementReader,
                IDataReader interpretationReader,
                Dictionary<string, int> readerDataFields,
                Dictionary<string, Dictionary<Drug.TestCodes, Dictionary<string, List<string>>>> antibioticLookup,
                string calnevioOrganismCode)
        {
            subject_id = ReadSpecificField(AMRIS_DataFields.subject_id, measurementReader, readerDataFields);
            gender = ReadSpecificField(AMRIS_DataFields.gender, measurementReader, readerDataFields);
        }

        public override string ToString()
        {
            // The order must match the isolate names in GetHeader, because the values and
            // the header columns are paired by position.
            IEnumerable<string> valueElements
                    = new string[]
                    {
                        laboratory_name,
                        submitter_name,
                        submission_date,
                        survey_type,
                        organisation_name,
                        specimen_id,
                        specimen_type,
                        date_of_collection,
                        reason,
                        isolate_id,
                        culture_result,
                        organism,
                        resphenotype,
                        subject_id,
                        gender
                    };

            return GenerateAntibioticRows(valueElements);
        }


        protected override List<string> GetHeader()
        {
            // laboratory_name and culture_result are written as literals because AMRIS_DataFields
            // declares no map for them; the seven descriptor names after the blank line close the
            // header.
            return new List<string>()
            {
                "laboratory_name",
                AMRIS_DataFields.submitter_name.Export_Name,
                AMRIS_DataFields.submission_date.Export_Name,
                AMRIS_DataFields.survey_type.Export_Name,
                AMRIS_DataFields.organisation_name.Export_Name,
                AMRIS_DataFields.specimen_id.Export_Name,
                AMRIS_DataFields.specimen_type.Export_Name,
                AMRIS_DataFields.date_of_collection.Export_Name,
                AMRIS_DataFields.reason.Export_Name,
                AMRIS_DataFields.isolate_id.Export_Name,
                "culture_result",
                AMRIS_DataFields.organism.Export_Name,
                AMRIS_DataFields.resphenotype.Export_Name,
                AMRIS_DataFields.subject_id.Export_Name,
                AMRIS_DataFields.gender.Export_Name,

                AMRIS_DataFields.AntibioticDescriptorFields.test_method,
                AMRIS_DataFields.AntibioticDescriptorFields.guideline,
                AMRIS_DataFields.AntibioticDescriptorFields.guideline_year,
                AMRIS_DataFields.AntibioticDescriptorFields.interpretation_criteria,
                AMRIS_DataFields.AntibioticDescriptorFields.antibiotic,
                AMRIS_DataFields.AntibioticDescriptorFields.result,
                AMRIS_DataFields.AntibioticDescriptorFields.interpretation
            };
        }

        #endregion Methods - Protected Override
    }
}
