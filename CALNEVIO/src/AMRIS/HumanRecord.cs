/*
 * Formats one human isolate for AMRIS, tagged with origin type "h": the columns of an
 * environmental record, then the patient (subject_id, hashed) and gender.
 */
namespace CALNEVIO.AMRIS
{
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using TorroTec;

    internal class HumanRecord : EnvironmentalRecord
    {
        /// <summary>
        /// Origin type code this subclass hands to the base class.
        /// </summary>
        protected override string OriginType { get; } = "h";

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

        /// <summary>
        /// A column missing from the listing leaves its value blank (or the unknown code, for coded fields).
        /// </summary>
        internal static string ReadSpecificField(ExportDataFieldMap field, IDataReader reader, Dictionary<string, int> readerDataFields)
        {
            return readerDataFields.ContainsKey(field.CALNEVIO_Name) ? reader[readerDataFields[field.CALNEVIO_Name]].NullSafeString() : null;
        }

        /// <summary>
        /// Reads the columns that only this record type exports.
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

        /// <summary>
        /// The isolate values of an environmental record, then this record's, as in GetHeader.
        /// </summary>
        protected override string GenerateAntibioticRows(IEnumerable<string> fixedFields) =>
            base.GenerateAntibioticRows(fixedFields.Concat(new[] { subject_id, gender }));

        protected override List<string> GetHeader()
        {
            List<string> header = base.GetHeader();
            header.InsertRange(header.IndexOf(AMRIS_DataFields.AntibioticDescriptorFields.test_method), new[] { AMRIS_DataFields.subject_id.Export_Name, AMRIS_DataFields.gender.Export_Name });
            return header;
        }
    }
}
