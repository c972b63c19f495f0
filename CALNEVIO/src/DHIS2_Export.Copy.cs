/*
 * Sets the shared analysis globals for an isolate line listing written to one file in the
 * DataFileFormats.DHIS2 format, then starts the analysis, which reads its settings from those
 * globals. The data file array is used from index 1, with index 0 left empty.
 */
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    public class DHIS2_Export
    {
        public static void RunExport(FileNameInfo[] datafiles, bool encryptPatientInformation, bool useTestInterpretations)
        {
            var m_dataFileNum = new string[Information.UBound(datafiles) + 1];     // this dimension will not be used in this sub

            // make sure to make a valid data file names
            for (int i = 1; i <= Information.UBound(datafiles); i++)
            {
                FileNameInfo dFile = datafiles[i];
                modDatabaseTools.CheckValidDataFile(dFile.FilePath, dFile.FileName, ref m_dataFileNum[i]);
            }

            Globals.Analysis.Study = AnalysisStudyTypes.IsolateListing;
            Globals.Analysis.LineListingAndSummary = false;

            Globals.Analysis.OutputMode = OutputModes.File;

            Globals.Analysis.ListingSummaryColumnVariable = 1;
            Globals.Analysis.ProfileSummaryColumnVariable = 1;

            Globals.s_analysisOptions.EncryptPatientInfo = encryptPatientInformation;
            Globals.s_analysisOptions.LineListTestInterpretations = useTestInterpretations;

            // With no organism chosen, a two-slot array whose slot 1 holds "ALL" takes its place,
            // keeping the same 1-based layout.
            if (Information.UBound(Globals.s_analysisOrganisms) == 0 || string.IsNullOrEmpty(Globals.s_analysisOrganisms[1].Code))
            {
                Globals.s_analysisOrganisms = new Organism[2];
                Globals.s_analysisOrganisms[1].Code = "ALL";
            }

            Globals.s_analysisFiles = new FileNameInfo[Information.UBound(datafiles) + 1];
            for (int file = 1, loopTo1 = Information.UBound(Globals.s_analysisFiles); file <= loopTo1; file++)
                Globals.s_analysisFiles[file] = datafiles[file];

            Globals.s_analysisExportFiles.OutputFileFormat = DataFileFormats.DHIS2;
            Globals.s_analysisExportFiles.NumExportFiles = 1;

            int currentCalcSetPositionNum = 0;
            bool updateRank = false, updateAMR_Rates = false, updateR_R_Rates = false, updateProfiles = false, writeCALNEVIOLog = false, writeGISStats = false;
            // The flags and counter are passed by reference because BeginAnalysis takes them that
            // way; their values afterwards are not read.
            modAnalysisRoutines.BeginAnalysis(ref currentCalcSetPositionNum, ref updateRank, ref updateAMR_Rates, ref updateR_R_Rates, ref updateProfiles, ref writeCALNEVIOLog, ref writeGISStats);
        }
    }
}
