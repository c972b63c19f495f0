/*
 * Declares how each AMRIS isolate column is sourced: every static ExportDataFieldMap pairs a
 * CALNEVIO field with its AMRIS export name and the further arguments that govern its value, and
 * AllCommonFields gathers them from this type. Record classes read each map's Export_Name to build
 * their header. The nested AntibioticDescriptorFields supplies the per-antibiotic column names
 * that follow the isolate columns. Coded fields such as survey_type, reason, gender and disease
 * name AMRIS_CodeDatabase and give an other-style text plus UnknownCode.
 */
namespace CALNEVIO.AMRIS
{
    using System.Collections.Generic;
    using static CALNEVIO.AMRIS.Constants;

    internal class AMRIS_DataFields : ExportDataFieldsBase
    {
        /// <summary>
        /// Only calls the base constructor; the maps used elsewhere are static and need no
        /// instance.
        /// </summary>
        public AMRIS_DataFields() : base()
        {
        }

        #region Properties - Public

        /// <summary>
        /// Plain fields like this one pass 1 as the third argument and empty strings for the
        /// database, fallback and unknown arguments.
        /// </summary>
        public static ExportDataFieldMap submitter_name { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Specimen.Submitter,
                    "submitter_name",
                    1,
                    "",
                    "",
                    "",
                    "");
        public static ExportDataFieldMap submission_date { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Specimen.SubmissionDate,
                    "submission_date",
                    1,
                    "",
                    "",
                    "",
                    "");
        /// <summary>
        /// Coded field: names AMRIS_CodeDatabase, followed by "Other" and UnknownCode as the two
        /// text arguments.
        /// </summary>
        public static ExportDataFieldMap survey_type { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.VetFields.SurveyType,
                    "survey_type",
                    1,
                    AMRIS_CodeDatabase,
                    "Other",
                    UnknownCode,
                    "");
        public static ExportDataFieldMap organisation_name { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Location.Institution,
                    "organisation_name",
                    1,
                    "",
                    "",
                    "",
                    "");
        /// <summary>
        /// Identifier fields (specimen_id, isolate_id, subject_id) pass TwelveCharacterField, which
        /// is 12, instead of 1 as the third argument.
        /// </summary>
        public static ExportDataFieldMap specimen_id { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Specimen.SpecimenNumber,
                    "specimen_id",
                    TwelveCharacterField,
                    "",
                    "",
                    "",
                    "");
        /// <summary>
        /// Takes the hidden numeric specimen type rather than the specimen type text, and passes
        /// UnknownCode without naming a lookup database.
        /// </summary>
        public static ExportDataFieldMap specimen_type { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Hidden.SpecimenTypeNumeric,
                    "specimen_type",
                    1,
                    "",
                    "",
                    UnknownCode,
                    "");
        public static ExportDataFieldMap date_of_collection { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Specimen.SpecimenDate,
                    "date_of_collection",
                    1,
                    "",
                    "",
                    "",
                    "");
        public static ExportDataFieldMap reason { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Specimen.Reason,
                    "reason",
                    1,
                    AMRIS_CodeDatabase,
                    "other",
                    UnknownCode,
                    "");
        public static ExportDataFieldMap isolate_id { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Hidden.IsolateNumber,
                    "isolate_id",
                    TwelveCharacterField,
                    "",
                    "",
                    "",
                    "");
        /// <summary>
        /// Names no lookup database, yet still carries "Other microorganism" and UnknownCode.
        /// </summary>
        public static ExportDataFieldMap organism { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Microbiology.Organism,
                    "organism",
                    1,
                    "",
                    "Other microorganism",
                    UnknownCode,
                    "");
        public static ExportDataFieldMap resphenotype { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.VetFields.ResistancePhenotype,
                    "resphenotype",
                    1,
                    AMRIS_CodeDatabase,
                    "Other",
                    UnknownCode,
                    "");
        /// <summary>
        /// Not among the environmental record's header or row values.
        /// </summary>
        public static ExportDataFieldMap subject_id { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Origin.PatientID,
                    "subject_id",
                    TwelveCharacterField,
                    "",
                    "",
                    "",
                    "");
        public static ExportDataFieldMap gender { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.CommonFields.Origin.Sex,
                    "gender",
                    1,
                    AMRIS_CodeDatabase,
                    "other",
                    UnknownCode,
                    "");
        public static ExportDataFieldMap disease { get; private set; }
            = new ExportDataFieldMap(
                    TorroTec.VetFields.SuspectedDisease,
                    "disease",
                    1,
                    AMRIS_CodeDatabase,
                    "Other disease",
                    UnknownCode,
                    "");
        /// <summary>
        /// Declared after every map because static initializers run in textual order; placed
        /// earlier, it would run while the map properties are still null.
        /// </summary>
        public static readonly Dictionary<string, List<ExportDataFieldMap>> AllCommonFields = GenerateAllFieldsDictionary(typeof(AMRIS_DataFields));

        #endregion Properties - Public

        #region Classes - Public

        /// <summary>
        /// Column names for the per-antibiotic part of each row, which follows the isolate columns;
        /// unlike the maps above, they are bare strings with no source field.
        /// </summary>
        public class AntibioticDescriptorFields
        {
            #region Properties - Public

            public static string test_method { get; private set; } = "test_method";
            public static string guideline { get; private set; } = "guideline";
            public static string guideline_year { get; private set; } = "guideline_year";
            public static string interpretation_criteria { get; private set; } = "interpretation_criteria";
            public static string antibiotic { get; private set; } = "antibiotic";
            public static string result { get; private set; } = "result";
            public static string interpretation { get; private set; } = "interpretation";

            #endregion Properties - Public
        }

        #endregion Classes - Public
    }
}
