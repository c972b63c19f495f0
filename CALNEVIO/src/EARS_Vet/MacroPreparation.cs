using System;
using System.IO;
using TorroTec;

namespace CALNEVIO.EARS_Vet
{
    /// <summary>
    /// Builds per-run temp macro and report files from the template for the EARS-Vet Quick
    /// Analysis.
    /// </summary>
    internal class MacroPreparation
    {
        /// <summary>
        /// Generates the macro and report files for Quick Analysis task
        /// </summary>
        /// <param name="dataYear">Data year to use in analysis</param>
        /// <returns>.rpt generated file name</returns>
        public static string GenerateEarsVetMacroAndReport(int dataYear)
        {
            // GUID names keep concurrent or repeated runs from overwriting each other's temp
            // files.
            string macroFileName = $"{Guid.NewGuid()}.mcr";
            string reportFileName = $"{Guid.NewGuid()}.rpt";

            // Both files are registered as temp files so they are cleaned up with the other temp
            // files.
            FileHelper.AddTempFile(macroFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);
            FileHelper.AddTempFile(reportFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);


            // Prepare data year filter
            string filterString = $"Isolates: {VetFields.DataYear} = {dataYear.ToInvariant()}";


            // Read and modify macro file
            using (StreamReader earsVetTableFile = new StreamReader(Globals.ApplicationEARS_Vet_MacroTemplatePath + Constants.EARS_Vet_MacroName))
            using (StreamWriter generatedEarsVetFile = new StreamWriter(Globals.TemporaryFilesPath + macroFileName))
            {
                // The template is copied line by line; only an exact match of the marker line is
                // replaced, so any change in spacing or case in the template leaves the year
                // unfiltered.
                while (!earsVetTableFile.EndOfStream)
                {
                    string quickAnalysisText = earsVetTableFile.ReadLine();

                    // Insert data year filter
                    if (quickAnalysisText ==  "//EARS-Vet DataYearFilter")
                    {
                        generatedEarsVetFile.WriteLine(filterString);
                        continue;
                    }
                            
                    generatedEarsVetFile.WriteLine(quickAnalysisText);
                }
            }


            // Generate report file
            using (StreamWriter reportFile = new StreamWriter(Globals.TemporaryFilesPath + reportFileName))
            {
                // The report file names the macro by file name only, so the macro must stay in the
                // temp folder next to the report.
                reportFile.WriteLine("Report name=EARS-Vet");
                reportFile.WriteLine(macroFileName);
            }

            return reportFileName;
        }
    }
}
