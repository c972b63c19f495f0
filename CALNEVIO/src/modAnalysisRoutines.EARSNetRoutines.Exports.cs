/*
 * Exports an isolate listing of all organisms from the given data files in the requested layout.
 * Each file is checked first, then the global analysis, organism, file and export settings are
 * filled in and BeginAnalysis runs the listing. When a data year is given, the laboratory's
 * breakpoint settings are swapped for that run only and restored in the finally block.
 */
using System;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class EARSNetRoutines
        {
            /// <summary>
            /// Runs an isolate listing of all organisms over the data files (1-based, slot 0 unused)
            /// and writes it in the EARS-Net/CAESAR or PAHO ReLAVRA layout (exportFormat) through
            /// SaveRecordset. A dataYear above 0 interprets with the dynamic breakpoints of that
            /// year for the run only; the laboratory's own settings are restored afterwards.
            /// Success is seen by the caller from the output file.
            /// </summary>
            public static void RunExport(string exportFormat, FileNameInfo[] dataFiles, string outputFilePath, string outputFileName,
                                         string dataSource, bool hashSpecimenNumber, DateTime reportingPeriodStartDate,
                                         DateTime reportingPeriodEndDate, int dataYear)
            {
                // Sized to the upper bound plus one to match the 1-based file array; slot 0 stays
                // null, and the loop does nothing when only slot 0 exists.
                string[] fileFormatOptions = new string[Information.UBound(dataFiles, 1) + 1];
                for (int i = 1, loopTo = Information.UBound(dataFiles, 1); i <= loopTo; i++)
                {
                    FileNameInfo info = dataFiles[i];
                    modDatabaseTools.CheckValidDataFile(info.FilePath, info.FileName, ref fileFormatOptions[i]);
                }

                // Both settings are saved before the try so the finally block can restore exactly
                // these values.
                bool savedDynamicBreakpoints = Globals.Laboratory.UseDynamicBreakpoints;
                AMR_Engine.InterpretationConfiguration savedConfiguration = Globals.Laboratory.AMR_EngineConfig;
                try
                {
                    if (dataYear > 0)
                    {
                        Globals.Laboratory.UseDynamicBreakpoints = true;
                        // The guideline year is set on a clone, so the saved configuration that
                        // the finally block puts back keeps its own year.
                        Globals.Laboratory.AMR_EngineConfig = savedConfiguration.Clone();
                        Globals.Laboratory.AMR_EngineConfig.GuidelineYear = dataYear;
                    }

                    // Runs before any field is set, so the settings below apply to the freshly
                    // initialized globals.
                    modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                    ref Analysis analysis = ref Globals.Analysis;
                    analysis.Study = AnalysisStudyTypes.IsolateListing;
                    analysis.LineListingAndSummary = false;
                    analysis.OutputMode = OutputModes.File;
                    analysis.ListingSummaryColumnVariable = 1;
                    analysis.ProfileSummaryColumnVariable = 1;

                    // Two slots with slot 0 unused: the single entry "ALL" in slot 1 covers every
                    // organism.
                    Globals.s_analysisOrganisms = new Organism[2];
                    Globals.s_analysisOrganisms[1].Code = "ALL";

                    // Same 1-based layout as dataFiles, so index i maps straight across.
                    Globals.s_analysisFiles = new FileNameInfo[Information.UBound(dataFiles, 1) + 1];
                    for (int i = 1, loopTo1 = Information.UBound(Globals.s_analysisFiles, 1); i <= loopTo1; i++)
                    {
                        Globals.s_analysisFiles[i] = dataFiles[i];
                    }

                    ref AnalysisExportFiles exportFiles = ref Globals.s_analysisExportFiles;
                    exportFiles.OutputFileFormat = exportFormat;
                    exportFiles.NumExportFiles = 1;
                    exportFiles.FirstExportFilePath = outputFilePath;
                    exportFiles.FirstExportFileName = outputFileName;

                    // Locals passed by ref only to receive BeginAnalysis's outputs; they are not
                    // read afterwards.
                    int selectedAnalysisFile = 0;
                    bool selectedTestOptions = false, analyzedData = false, tablesPopulated = false;
                    bool suppressedOrgs = false, distributeTables = false, displayReport = false;

                    modAnalysisRoutines.BeginAnalysis(ref selectedAnalysisFile, ref selectedTestOptions, ref analyzedData,
                                            ref tablesPopulated, ref suppressedOrgs, ref distributeTables,
                                            ref displayReport, default(DateTime), dataSource, hashSpecimenNumber,
                                            reportingPeriodStartDate, reportingPeriodEndDate, false);
                }
                finally
                {
                    // Runs even when BeginAnalysis throws, and any exception still propagates,
                    // since there is no catch.
                    Globals.Laboratory.UseDynamicBreakpoints = savedDynamicBreakpoints;
                    Globals.Laboratory.AMR_EngineConfig = savedConfiguration;
                }
            }
        }
    }
}
