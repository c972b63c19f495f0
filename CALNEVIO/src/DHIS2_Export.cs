using Microsoft.VisualBasic;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    public class PDF_Helper
    {
        /// <summary>
        /// Shows a Yes/No box on the default desktop; on Yes, opens the file with the shell's
        /// associated program and returns true, otherwise returns false.
        /// </summary>
        public static bool AskOpenPDF(string fullFilePath)
        {
            if ((System.Windows.Forms.MessageBox.Show(TorroTec_Resources.Resources.DoYouWantToOpenTheFileNow + "\r\n\r\n" + fullFilePath,
                TorroTec.DataFileFormats.PDF, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question,
                System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly)
                == System.Windows.Forms.DialogResult.Yes))
            {
                System.Diagnostics.Process.Start(fullFilePath);
                return true;
            }
            else
                return false;
        }

    }


    public class DHIS2_Export
    {
        public static void RunExport(FileNameInfo[] datafiles, bool encryptPatientInformation, bool useTestInterpretations)
        {
            // Arrays here are 1-based: slot 0 is never used, so sizing by UBound plus one gives
            // indices 1 through UBound.
            var dataFilesState = new string[Information.UBound(datafiles) + 1];
            int loopTo = Information.UBound(datafiles);
            // Starts at 1 because element 0 of datafiles is not a real file; a two-element array
            // holds one file.
            for (int j = 1, loopTo1 = loopTo; j <= loopTo1; j++)
            {
                var thisFile = datafiles[j];
                modDatabaseTools.CheckValidDataFile(thisFile.FilePath, thisFile.FileName, ref dataFilesState[j]);
            }

            // These settings are global state read by BeginAnalysis, so all of them must be set
            // before it is called.
            Globals.Analysis.Study = AnalysisStudyTypes.IsolateListing;
            Globals.Analysis.LineListingAndSummary = false; // Too slow with Summary
            Globals.Analysis.OutputMode = OutputModes.File;
            Globals.Analysis.ListingSummaryColumnVariable = 1; // Not used because LineListingAndSummary = False
            Globals.Analysis.ProfileSummaryColumnVariable = 1; // 1 /return all codes. 2 /return full names

            Globals.s_analysisOptions.EncryptPatientInfo = encryptPatientInformation;
            Globals.s_analysisOptions.LineListTestInterpretations = useTestInterpretations;

            // N.B. Update breakpoints for all organisms
            if ((Information.UBound(Globals.s_analysisOrganisms) == 0) || string.IsNullOrEmpty(Globals.s_analysisOrganisms[1].Code))
            {
                Globals.s_analysisOrganisms = new Organism[2];
                Globals.s_analysisOrganisms[1].Code = "ALL";
            }

            // The file list is copied into the global list with the same 1-based layout, with slot
            // 0 left empty.
            Globals.s_analysisFiles = new FileNameInfo[Information.UBound(datafiles) + 1];
            int loopTo2 = Information.UBound(Globals.s_analysisFiles);
            for (int i = 1, loopTo3 = loopTo2; i <= loopTo3; i++)
                Globals.s_analysisFiles[i] = datafiles[i];

            // Only the format and count are set; no output path or name is given for this export.
            Globals.s_analysisExportFiles.OutputFileFormat = DataFileFormats.DHIS2;
            Globals.s_analysisExportFiles.NumExportFiles = 1;

            int numIsolates = 0;
            bool blnSaveFilenames = false;
            bool blnNameSearch = false;
            bool blnShowHealthcareFacilities = false;
            bool blnShowOrganismNames = false;
            bool blnShowBreakpoints = false;
            bool blnExtraOption = false;
            // The flags are passed by reference and may be changed by the call; their values after
            // the call are not read here.
            modAnalysisRoutines.BeginAnalysis(ref numIsolates, ref blnSaveFilenames, ref blnNameSearch,
                  ref blnShowHealthcareFacilities, ref blnShowOrganismNames, ref blnShowBreakpoints, ref blnExtraOption);
        }
    }
}
