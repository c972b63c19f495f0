/*
 * Exports data files as a text isolate listing by filling in shared Globals analysis settings and
 * then calling BeginAnalysis. The analysis reads those settings, so all of them must be set before
 * that call.
 */
using System;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    public class TextExport
    {
        /// <summary>
        /// Arrays here are 1-based. Index 0 of datafiles is not used, and the files sit at indexes
        /// 1 through UBound.
        /// </summary>
        public static void RunExport(FileNameInfo[] datafiles, string outputFilePath, string outputFileName, bool encryptPatientInformation, bool horizontalAntimicrobialResults,
                                     bool useTestInterpretations, bool enforceCodeLists)
        {
            // UBound is Length − 1, so this array has one slot per element of datafiles, and slot
            // 0 stays unused.
            var dataFilesState = new string[Information.UBound(datafiles) + 1];
            int loopTo = Information.UBound(datafiles);
            for (int j = 1, loopTo1 = loopTo; j <= loopTo1; j++)
            {
                var thisFile = datafiles[j];
                // The result for each file is written into its slot by reference. This method does
                // not read that result afterward.
                modDatabaseTools.CheckValidDataFile(thisFile.FilePath, thisFile.FileName, ref dataFilesState[j]);
            }

            // This sets up an isolate listing written to a file, without the summary section.
            Globals.Analysis.Study = AnalysisStudyTypes.IsolateListing;
            Globals.Analysis.LineListingAndSummary = false; // Too slow with Summary
            Globals.Analysis.OutputMode = OutputModes.File;
            Globals.Analysis.ListingSummaryColumnVariable = 1; // Not used because LineListingAndSummary = False
            Globals.Analysis.ProfileSummaryColumnVariable = 1; // 1 /return all codes. 2 /return full names

            Globals.s_analysisOptions.EncryptPatientInfo = encryptPatientInformation;
            Globals.s_analysisOptions.HorizontalAntimicrobialResults = horizontalAntimicrobialResults;
            Globals.s_analysisOptions.LineListTestInterpretations = useTestInterpretations;

            // N.B. Update breakpoints for all organisms
            if ((Information.UBound(Globals.s_analysisOrganisms) == 0) || string.IsNullOrEmpty(Globals.s_analysisOrganisms[1].Code))
            {
                Globals.s_analysisOrganisms = new Organism[2];
                Globals.s_analysisOrganisms[1].Code = "ALL";
            }

            // This replaces the global file list with a new array of the same size and copies
            // slots 1 through UBound from datafiles.
            Globals.s_analysisFiles = new FileNameInfo[Information.UBound(datafiles) + 1];
            int loopTo2 = Information.UBound(Globals.s_analysisFiles);
            for (int i = 1, loopTo3 = loopTo2; i <= loopTo3; i++)
                Globals.s_analysisFiles[i] = datafiles[i];

            // There is a single text output file at the given path and name.
            Globals.s_analysisExportFiles.NumExportFiles = 1;
            Globals.s_analysisExportFiles.OutputFileFormat = DataFileFormats.Text;
            Globals.s_analysisExportFiles.FirstExportFilePath = outputFilePath;
            Globals.s_analysisExportFiles.FirstExportFileName = outputFileName;

            int numIsolates = 0;
            bool blnSaveFilenames = false;
            bool blnNameSearch = false;
            bool blnShowHealthcareFacilities = false;
            bool blnShowOrganismNames = false;
            bool blnShowBreakpoints = false;
            bool blnExtraOption = false;
            bool blnEnforceCodeLists = enforceCodeLists;
            // All flags except enforceCodeLists are passed as false, and the date arguments are
            // default(DateTime). The values BeginAnalysis writes back through ref are thrown away.
            modAnalysisRoutines.BeginAnalysis(ref numIsolates, ref blnSaveFilenames, ref blnNameSearch,
                  ref blnShowHealthcareFacilities, ref blnShowOrganismNames, ref blnShowBreakpoints, ref blnExtraOption,
                  default(DateTime), "", false, default(DateTime), default(DateTime), blnEnforceCodeLists);
        }
    }
}
