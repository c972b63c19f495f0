/*
 * Where and how an analysis writes its output: the format (a DataFileFormats code), the first and
 * second output file, and the DHIS2 export options.
 */
namespace CALNEVIO
{
    internal struct AnalysisExportFiles
    {
        public string OutputFileFormat;
        public int NumExportFiles;
        public string FirstExportFilePath;
        public string FirstExportFileName;
        public string SecondExportFilePath;
        public string SecondExportFileName;
        public bool OutputToCALNEVIOStructure;
        public bool AMASS_Export;
        public TorroTec.DHIS2.Options DHIS2_Options;
    }
}
