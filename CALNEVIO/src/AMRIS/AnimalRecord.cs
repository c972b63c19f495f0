/*
 * Formats one animal isolate for AMRIS, tagged with origin type "a": the columns of an
 * environmental record, then the suspected disease.
 */
namespace CALNEVIO.AMRIS
{
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using TorroTec;

    internal class AnimalRecord : EnvironmentalRecord
    {
        /// <summary>
        /// Origin type code this subclass hands to the base class.
        /// </summary>
        protected override string OriginType { get; } = "a";

        private string _disease;
        public string disease
        {
            get => AMRIS_DataFields.disease.MapToExportCode(_disease);
            set { _disease = value; }
        }

        /// <summary>
        /// Reads the column that only this record type exports.
        /// </summary>
        protected override void PopulateExportSpecificIsolateFields(
                IDataReader measurementReader,
                IDataReader interpretationReader,
                Dictionary<string, int> readerDataFields,
                Dictionary<string, Dictionary<Drug.TestCodes, Dictionary<string, List<string>>>> antibioticLookup,
                string calnevioOrganismCode)
        {
            disease = HumanRecord.ReadSpecificField(AMRIS_DataFields.disease, measurementReader, readerDataFields);
        }

        /// <summary>
        /// The isolate values of an environmental record, then this record's, as in GetHeader.
        /// </summary>
        protected override string GenerateAntibioticRows(IEnumerable<string> fixedFields) =>
            base.GenerateAntibioticRows(fixedFields.Concat(new[] { disease }));

        protected override List<string> GetHeader()
        {
            List<string> header = base.GetHeader();
            header.InsertRange(header.IndexOf(AMRIS_DataFields.AntibioticDescriptorFields.test_method), new[] { AMRIS_DataFields.disease.Export_Name });
            return header;
        }
    }
}
