/*
 * The files of the antibiogram Word report: the %Susceptible summaries that its analysis report
 * writes (Gram-positive and Gram-negative, unstratified as in AnalysisOutputFiles and stratified
 * by laboratory, sex, age group, location type and specimen type), the antibiogram and legend
 * files that GenerateAntibiogramFile makes from them, and the table layouts: the organism (and the
 * stratum) left-justified, the legend names in columns 1, 3 and 5 as in Tables; the %RIS tables of
 * the priority organisms give the antibiotic and the columns after it.
 */
namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        public partial class AntibiogramWord
        {
            private partial class LocalAnalysisOutputFiles
            {
                public partial class Tables
                {
                    public partial class PercentSusceptible
                    {
                        /// <summary>
                        /// NoStratification reads this summary as GenerateAntibiogramFile's input,
                        /// at Globals.TemporaryFilesPath plus this FileName. While ReadRunReport
                        /// runs, GenerateAntibiogramReport points s_applicationOutputPathCurrent at
                        /// that same folder. So the name kept here has to be the one the analysis
                        /// writes there.
                        /// </summary>
                        public static SessionFile GramPositiveNoStratification { get; private set; } = new SessionFile("%Susceptible - Gram positive.txt");
                        /// <summary>
                        /// The stratified inputs are read only when their field is present.
                        /// ByLaboratory, BySex, ByAgeGroup, ByLocationType and BySpecimenType each
                        /// run inside a MinimumFieldsPresent check in ExtendedAntibiogramSection,
                        /// and each passes true as the last argument of GenerateAntibiogramFile.
                        /// </summary>
                        public static SessionFile GramPositiveByLaboratory { get; private set; } = new SessionFile("%Susceptible - Gram positive by laboratory.txt");
                        public static SessionFile GramPositiveBySex { get; private set; } = new SessionFile("%Susceptible - Gram positive by sex.txt");
                        /// <summary>
                        /// ExtendedAntibiogramSection gates the age-group summaries on the Age
                        /// field, not on a separate age-group field.
                        /// </summary>
                        public static SessionFile GramPositiveByAgeGroup { get; private set; } = new SessionFile("%Susceptible - Gram positive by age group.txt");
                        /// <summary>
                        /// ExtendedAntibiogramSection gates the location-type summaries on the
                        /// WardType field.
                        /// </summary>
                        public static SessionFile GramPositiveByLocationType { get; private set; } = new SessionFile("%Susceptible - Gram positive by location type.txt");
                        public static SessionFile GramPositiveBySpecimenType { get; private set; } = new SessionFile("%Susceptible - Gram positive by specimen type.txt");
                        /// <summary>
                        /// Each Gram-negative input pairs with a Gram-positive one. Each generating
                        /// method converts both in one call sequence, Gram-positive first, so the
                        /// two files of a stratum are produced together or not at all.
                        /// </summary>
                        public static SessionFile GramNegativeNoStratification { get; private set; } = new SessionFile("%Susceptible - Gram negative.txt");
                        public static SessionFile GramNegativeByLaboratory { get; private set; } = new SessionFile("%Susceptible - Gram negative by laboratory.txt");
                        public static SessionFile GramNegativeBySex { get; private set; } = new SessionFile("%Susceptible - Gram negative by sex.txt");
                        public static SessionFile GramNegativeByAgeGroup { get; private set; } = new SessionFile("%Susceptible - Gram negative by age group.txt");
                        public static SessionFile GramNegativeByLocationType { get; private set; } = new SessionFile("%Susceptible - Gram negative by location type.txt");
                        public static SessionFile GramNegativeBySpecimenType { get; private set; } = new SessionFile("%Susceptible - Gram negative by specimen type.txt");
                    }
                }
            }

            /// <summary>
            /// Each stratum has a table and its legend here. One GenerateAntibiogramFile call
            /// writes both, as its second and third arguments, at Globals.TemporaryFilesPath plus
            /// the FileName. The inputs and outputs share that folder, so these names must stay
            /// distinct from the PercentSusceptible ones.
            /// </summary>
            private class LocalFilteredOutputFiles
            {
                /// <summary>
                /// NoStratification writes this from
                /// PercentSusceptible.GramPositiveNoStratification. That call runs whenever the
                /// data has an organism field, before any stratified pair is made.
                /// </summary>
                public static SessionFile GramPositiveNoStratification { get; private set; } = new SessionFile("GramPositiveNoStratification.txt");
                /// <summary>
                /// This legend is added to the document right after its table. It passes the
                /// trailing flags true, true, false, false, false, false, while the antibiogram
                /// table itself uses the AddTableFromFile defaults.
                /// </summary>
                public static SessionFile GramPositiveNoStratificationLegend { get; private set; } = new SessionFile("GramPositiveNoStratificationLegend.txt");
                /// <summary>
                /// A stratified output exists only after its generating method has run. The
                /// AddTableFromFile calls that read it sit inside the same field check, so a
                /// missing field skips both the write and the read.
                /// </summary>
                public static SessionFile GramPositiveByLaboratory { get; private set; } = new SessionFile("GramPositiveByLaboratory.txt");
                public static SessionFile GramPositiveByLaboratoryLegend { get; private set; } = new SessionFile("GramPositiveByLaboratoryLegend.txt");
                public static SessionFile GramPositiveBySex { get; private set; } = new SessionFile("GramPositiveBySex.txt");
                public static SessionFile GramPositiveBySexLegend { get; private set; } = new SessionFile("GramPositiveBySexLegend.txt");
                public static SessionFile GramPositiveByAgeGroup { get; private set; } = new SessionFile("GramPositiveByAgeGroup.txt");
                public static SessionFile GramPositiveByAgeGroupLegend { get; private set; } = new SessionFile("GramPositiveByAgeGroupLegend.txt");
                public static SessionFile GramPositiveByLocationType { get; private set; } = new SessionFile("GramPositiveByLocationType.txt");
                public static SessionFile GramPositiveByLocationTypeLegend { get; private set; } = new SessionFile("GramPositiveByLocationTypeLegend.txt");
                public static SessionFile GramPositiveBySpecimenType { get; private set; } = new SessionFile("GramPositiveBySpecimenType.txt");
                public static SessionFile GramPositiveBySpecimenTypeLegend { get; private set; } = new SessionFile("GramPositiveBySpecimenTypeLegend.txt");
                public static SessionFile GramNegativeNoStratification { get; private set; } = new SessionFile("GramNegativeNoStratification.txt");
                public static SessionFile GramNegativeNoStratificationLegend { get; private set; } = new SessionFile("GramNegativeNoStratificationLegend.txt");
                public static SessionFile GramNegativeByLaboratory { get; private set; } = new SessionFile("GramNegativeByLaboratory.txt");
                public static SessionFile GramNegativeByLaboratoryLegend { get; private set; } = new SessionFile("GramNegativeByLaboratoryLegend.txt");
                public static SessionFile GramNegativeBySex { get; private set; } = new SessionFile("GramNegativeBySex.txt");
                public static SessionFile GramNegativeBySexLegend { get; private set; } = new SessionFile("GramNegativeBySexLegend.txt");
                public static SessionFile GramNegativeByAgeGroup { get; private set; } = new SessionFile("GramNegativeByAgeGroup.txt");
                public static SessionFile GramNegativeByAgeGroupLegend { get; private set; } = new SessionFile("GramNegativeByAgeGroupLegend.txt");
                public static SessionFile GramNegativeByLocationType { get; private set; } = new SessionFile("GramNegativeByLocationType.txt");
                public static SessionFile GramNegativeByLocationTypeLegend { get; private set; } = new SessionFile("GramNegativeByLocationTypeLegend.txt");
                public static SessionFile GramNegativeBySpecimenType { get; private set; } = new SessionFile("GramNegativeBySpecimenType.txt");
                public static SessionFile GramNegativeBySpecimenTypeLegend { get; private set; } = new SessionFile("GramNegativeBySpecimenTypeLegend.txt");
            }

            /// <summary>
            /// Each entry pairs a file with two column arrays for AddTableFromFile. C# runs a
            /// class's static initializers before its static members are first read. So
            /// LocalFilteredOutputFiles is set up before these initializers read its properties,
            /// and each SessionFile passed here already exists.
            /// </summary>
            private class LocalTableInfo
            {
                /// <summary>
                /// Only the second array differs between kinds of table. The first is { 0, -1 } in
                /// every antibiogram and legend entry. A layout change for one kind therefore means
                /// editing the second array on both its Gram-positive and Gram-negative lines.
                /// </summary>
                public static TableInfo GramPositiveNoStratification { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveNoStratification, new int[] { 0, -1 }, new int[] { 0 });
                public static TableInfo GramPositiveNoStratificationLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveNoStratificationLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramPositiveByLaboratory { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveByLaboratory, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramPositiveByLaboratoryLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveByLaboratoryLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramPositiveBySex { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveBySex, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramPositiveBySexLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveBySexLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramPositiveByAgeGroup { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveByAgeGroup, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramPositiveByAgeGroupLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveByAgeGroupLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramPositiveByLocationType { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveByLocationType, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramPositiveByLocationTypeLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveByLocationTypeLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramPositiveBySpecimenType { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveBySpecimenType, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramPositiveBySpecimenTypeLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramPositiveBySpecimenTypeLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                /// <summary>
                /// The Gram-negative entries repeat the Gram-positive arrays exactly.
                /// ExtendedAntibiogramSection adds each Gram-negative table and legend after the
                /// Gram-positive pair of the same stratum.
                /// </summary>
                public static TableInfo GramNegativeNoStratification { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeNoStratification, new int[] { 0, -1 }, new int[] { 0 });
                public static TableInfo GramNegativeNoStratificationLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeNoStratificationLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramNegativeByLaboratory { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeByLaboratory, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramNegativeByLaboratoryLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeByLaboratoryLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramNegativeBySex { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeBySex, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramNegativeBySexLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeBySexLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramNegativeByAgeGroup { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeByAgeGroup, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramNegativeByAgeGroupLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeByAgeGroupLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramNegativeByLocationType { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeByLocationType, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramNegativeByLocationTypeLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeByLocationTypeLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                public static TableInfo GramNegativeBySpecimenType { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeBySpecimenType, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo GramNegativeBySpecimenTypeLegend { get; private set; } = new TableInfo(LocalFilteredOutputFiles.GramNegativeBySpecimenTypeLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });
                /// <summary>
                /// These three read AnalysisOutputFiles.Tables.RIS files directly, with no
                /// GenerateAntibiogramFile step. They are also the only entries whose first array
                /// is { 3, -4 } instead of { 0, -1 }. ExtendedAntibiogramSection adds them last,
                /// with flags false, false, true, false, true, true. They sit inside the
                /// organism-field check only, so they appear even when no stratum field is present.
                /// </summary>
                public static TableInfo Staph_aureus { get; private set; } = new TableInfo(AnalysisOutputFiles.Tables.RIS.sau, new int[] { 3, -4 }, new int[] { 0 });
                /// <summary>
                /// This table follows the S. aureus table and precedes the S. pneumoniae one. The
                /// order of the AddTableFromFile calls sets that sequence, not the order of these
                /// properties.
                /// </summary>
                public static TableInfo Esch_coli { get; private set; } = new TableInfo(AnalysisOutputFiles.Tables.RIS.eco, new int[] { 3, -4 }, new int[] { 0 });
                /// <summary>
                /// This table uses the same arrays as the other two RIS entries, so all three share
                /// one column layout in the document.
                /// </summary>
                public static TableInfo Strep_pneumoniae { get; private set; } = new TableInfo(AnalysisOutputFiles.Tables.RIS.spn, new int[] { 3, -4 }, new int[] { 0 });
            }
        }
    }
}
