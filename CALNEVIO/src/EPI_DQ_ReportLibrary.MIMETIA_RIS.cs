/*
 * The %RIS tables of the MIMETIA report's priority organisms split by inpatients and outpatients,
 * named like the other RIS tables of the analysis output, and the stacked RIS graphs made from
 * them.
 */
namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        protected partial class AnalysisOutputFiles
        {
            public partial class Tables
            {
                public partial class RIS
                {
                    /// <summary>
                    /// Each organism code has an inpatient and an outpatient file. The two names
                    /// differ only in their last word, following the pattern of the other
                    /// priority-organism RIS tables.
                    /// </summary>
                    public static SessionFile Esch_coli_inpatient { get; private set; } = new SessionFile("RIS - priority organisms - eco - Inpatient.txt");
                    public static SessionFile Esch_coli_outpatient { get; private set; } = new SessionFile("RIS - priority organisms - eco - Outpatient.txt");
                    /// <summary>
                    /// The setters are private, so these names are fixed once this class is first
                    /// used.
                    /// </summary>
                    public static SessionFile Staph_aureus_inpatient { get; private set; } = new SessionFile("RIS - priority organisms - sau - Inpatient.txt");
                    public static SessionFile Staph_aureus_outpatient { get; private set; } = new SessionFile("RIS - priority organisms - sau - Outpatient.txt");
                    /// <summary>
                    /// Only the file name is stored here. Code such as the generators joins a
                    /// SessionFile's FileName to a folder path when it reads or writes it.
                    /// </summary>
                    public static SessionFile Kleb_pneumo_inpatient { get; private set; } = new SessionFile("RIS - priority organisms - kpn - Inpatient.txt");
                    public static SessionFile Kleb_pneumo_outpatient { get; private set; } = new SessionFile("RIS - priority organisms - kpn - Outpatient.txt");
                }
            }
        }

        public partial class MIMETIA_EpidemiologyReport
        {
            /// <summary>
            /// Graphs is private to the report class, so only MIMETIA_EpidemiologyReport code can
            /// refer to these image names.
            /// </summary>
            private class Graphs
            {
                public class RIS
                {
                    /// <summary>
                    /// Each graph name matches its RIS table name with "priority organisms" dropped
                    /// and a .png extension. This keeps every table paired with its image by
                    /// organism code and patient type.
                    /// </summary>
                    public static SessionFile Esch_coli_inpatient { get; private set; } = new SessionFile("RIS - eco - Inpatient.png");
                    public static SessionFile Esch_coli_outpatient { get; private set; } = new SessionFile("RIS - eco - Outpatient.png");
                    public static SessionFile Staph_aureus_inpatient { get; private set; } = new SessionFile("RIS - sau - Inpatient.png");
                    public static SessionFile Staph_aureus_outpatient { get; private set; } = new SessionFile("RIS - sau - Outpatient.png");
                    public static SessionFile Kleb_pneumo_inpatient { get; private set; } = new SessionFile("RIS - kpn - Inpatient.png");
                    public static SessionFile Kleb_pneumo_outpatient { get; private set; } = new SessionFile("RIS - kpn - Outpatient.png");
                }
            }
        }
    }
}
