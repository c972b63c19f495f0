/*
 * Declares the INFECT-AMR export columns as static ExportDataFieldMap entries. Each entry ties a
 * CommonFields source column to an export name and a length setting, and patient setting and sex
 * also get the INFECT_AMR_Codes table. AllCommonFields gathers them by passing this type to
 * GenerateAllFieldsDictionary, and the nested class holds the four column names used for
 * per-antibiotic values.
 */
using System.Collections.Generic;
using TorroTec;

namespace CALNEVIO.INFECT_AMR
{
    class INFECT_AMR_DataFields : ExportDataFieldsBase
    {
        public INFECT_AMR_DataFields()
        {
        }

        public static ExportDataFieldMap patient_identifier { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.PatientID, "patient-identifier", 1, "", "", "", "");
        public static ExportDataFieldMap microorganism { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Organism, "microorganism", Constants.OneHundredCharacterField, "", "", "", "");
        public static ExportDataFieldMap sample_collection_date { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenDate, "sample-collection-date", 1, "", "", "", "");
        public static ExportDataFieldMap patient_age { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.Age, "patient-age", 1, "", "", "", "");
        /// <summary>
        /// Sample sources are read from CommonFields.Hidden.SpecimenTypeNumeric.
        /// </summary>
        public static ExportDataFieldMap sample_sources { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.SpecimenTypeNumeric, "sample-sources", Constants.OneHundredCharacterField, "", "", "", "");
        public static ExportDataFieldMap patient_setting { get; private set; } = new ExportDataFieldMap(CommonFields.Location.WardType, "patient-setting", 1, Constants.INFECT_AMR_Codes, "outpatient", "", "");
        /// <summary>
        /// Unlike the other maps, region has an empty source column name.
        /// </summary>
        public static ExportDataFieldMap region { get; private set; } = new ExportDataFieldMap("", "region", Constants.FiftyCharacterField, "", "", "", "");
        public static ExportDataFieldMap department { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Department, "department", Constants.FiftyCharacterField, "", "", "", "");
        public static ExportDataFieldMap institution { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Institution, "institution", Constants.FiveFiftyCharacterField, "", "", "", "");
        public static ExportDataFieldMap patient_sex { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.Sex, "patient-sex", 1, Constants.INFECT_AMR_Codes, "other", "", "");
        /// <summary>
        /// Static initializers run in textual order, so this must stay below the field maps; placed
        /// above them, it would run while they are still null.
        /// </summary>
        public static readonly Dictionary<string, List<ExportDataFieldMap>> AllCommonFields = GenerateAllFieldsDictionary(typeof(INFECT_AMR_DataFields));

        public class AntibioticDescriptorFields
        {
            public AntibioticDescriptorFields()
            {
            }

            /// <summary>
            /// Export names for an antibiotic's substance and its qualitative, MIC and disk
            /// diffusion results, kept as plain strings rather than field maps.
            /// </summary>
            public static string substance { get; private set; } = "substance";
            public static string resistance_qualitative { get; private set; } = "resistance-qualitative";
            public static string resistance_quantitative_mic { get; private set; } = "resistance-quantitative-mic";
            public static string resistance_quantitative_disc_diffusion { get; private set; } = "resistance-quantitative-disc-diffusion";
        }
    }
}
