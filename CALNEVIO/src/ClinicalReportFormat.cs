/*
 * Layout of the printed clinical report: headings and footers with their fonts and alignments, the
 * data fields printed in each block, and the report options.
 */
using TorroTec;

namespace CALNEVIO
{
    internal struct ClinicalReportFormat
    {
        public string[] ReportHeading;
        public FontInfo[] ReportHeadingFont;
        public int[] ReportHeadingAlignment;
        public string[] ReportFooter;
        public FontInfo[] ReportFooterFont;
        public int[] ReportFooterAlignment;
        public bool ReportFooterInclude;
        public FontInfo DataFieldsFont;
        public int[] DataFieldsClinical1;
        public int[] DataFieldsClinical2;
        public int[] DataFieldsResults;
        public bool MeasurementsAndInterpretations;
        public bool ConditionalAntibioticReporting;
        public bool PrintClinicalMessage;
        public int NumberOfReportsPerPage;
        public int BeginReport;
        public string LogoFile;
    }
}
