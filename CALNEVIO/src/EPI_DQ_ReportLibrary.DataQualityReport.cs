/*
 * The test practices and data quality report: the command-line form (argument 2 the
 * configuration, 3 the document, 4 onward the data files), which publishes the report the same
 * way as the quick analysis does, and the document itself: 1 data volume with data completeness
 * and validity, 2 patient and sample details, 3 antimicrobial susceptibility test practices (the
 * fastidious organisms, the share of quantitative results per test method, the S. aureus and
 * E. coli drug-bug combinations tested without breakpoints, and the number tested graphs).
 */
using System.Collections.Generic;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        public partial class DataQualityReport
        {
            public static void GenerateReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError = true)
            {
                GenerateWordReportBatchMode(commandLineArguments, terminateSystemOnError, ReportFileName, (output, inputFiles, path, name) => GenerateAndPublishDataQualityReport(output, inputFiles, path, name));
            }

            /// <summary>
            /// Writes the document at the (temporary) path given; the publisher offers to open the
            /// published file.
            /// </summary>
            public static void GenerateDataQualityWordDocument(AnalysisExportFiles wordDocumentOutputFileInfo, List<string> inputFileList)
            {
                WriteWordReportDocument(wordDocumentOutputFileInfo, Resources.TestPracticesAndQualityReport, wordDoc =>
                {
                    int laboratoryCount = GetLaboratoryCount();
                    if (!Globals.CancelAnalysis)
                        AddDataVolumeSection(wordDoc, laboratoryCount, true, true, inputFileList);
                    if (!Globals.CancelAnalysis)
                        PatientAndSampleDetailsSection(wordDoc);
                    if (!Globals.CancelAnalysis)
                        TestPracticesSection(wordDoc);
                }, false);
            }

            private static void TestPracticesSection(WordprocessingDocument wordDoc)
            {
                ReportProgress?.Invoke(true, Resources.AntimicrobialSusceptibilityTestPractices);
                AddSection(wordDoc);
                AddParagraph(wordDoc, "3. " + Resources.AntimicrobialSusceptibilityTestPractices, "Heading1");

                if (MinimumFieldsPresent(wordDoc, CommonFields.Microbiology.Organism))
                    AddTableFromFile(wordDoc, Tables.FastidiousOrganisms, "The distribution of fastidious organisms.", true);

                GenerateQuantitativeMeasurementsFile();
                AddTableFromFile(wordDoc, Tables.QuantitativeTesting, "The percentage of quantitative results by test method.", true);

                GenerateIndividualFileInvalidDrugBugCombinations(Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.RIS.Staph_aureus.FileName, Globals.TemporaryFilesPath + FilteredOutputFiles.InvalidStaphDrugBugCombinations.FileName);
                AddTableFromFile(wordDoc, Tables.InvalidStaphTests, "Staphylococcus aureus: antibiotics tested that have no breakpoints.", true);
                GenerateIndividualFileInvalidDrugBugCombinations(Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.RIS.Esch_coli.FileName, Globals.TemporaryFilesPath + FilteredOutputFiles.InvalidEcoliDrugBugCombinations.FileName);
                AddTableFromFile(wordDoc, Tables.InvalidEcoliTests, "Escherichia coli: antibiotics tested that have no breakpoints.", true);

                AddAllMatchingImages(wordDoc, Globals.TemporaryFilesPath, AnalysisOutputFiles.Graphs.NumberTestedPattern, JustificationValues.Center, "The number of isolates tested with each antibiotic.");
            }
        }
    }
}
