/*
 * Formats one environmental isolate for AMRIS, tagged with origin type "e". The base class fills
 * the shared fields, and this class takes nothing more from the measurement or interpretation
 * readers. ToString passes thirteen isolate values to GenerateAntibioticRows to build the output
 * text. GetHeader lists the same thirteen columns followed by the seven per-antibiotic descriptor
 * columns.
 */
namespace CALNEVIO.AMRIS
{
    using System.Collections.Generic;
    using System.Data;
    using TorroTec;

    internal class EnvironmentalRecord : AMRIS_RecordBase
    {
        #region Constructors

        /// <summary>
        /// Constructor override, calls base constructor.
        /// </summary>
        public EnvironmentalRecord() : base()
        {
        }

        #endregion Constructors

        #region Properties - Protected Override

        /// <summary>
        /// Origin type code this subclass hands to the base class.
        /// </summary>
        protected override string OriginType { get; } = "e";


        #endregion Properties - Protected Override

        #region Methods - Protected Override

        /// <summary>
        /// Does nothing, so environmental rows take no extra values from the readers or the
        /// antibiotic lookup.
        /// </summary>
        protected override void PopulateExportSpecificIsolateFields(
                IDataReader measurementReader,
                IDataReader interpretationReader,
                Dictionary<string, int> readerDataFields,
                Dictionary<string, Dictionary<Drug.TestCodes, Dictionary<string, List<string>>>> antibioticLookup,
                string calnevioOrganismCode)
        {
        }

        public override string ToString()
        {
            // The order must match the first thirteen names in GetHeader, because the values and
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
                        resphenotype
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
