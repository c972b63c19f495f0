/*
 * Builds the antimicrobial-resistance data quality report as a Word document.
 * GenerateAndPublishDataQualityReport checks the shared cancel flag and confirms any overwrite. It
 * then calls GenerateAndPublishWordReport, which has the content built at a temporary path,
 * finalizes its fields and publishes it to the requested path. The content comes from
 * GenerateDataQualityReport: it runs the saved analysis report over the input files, then hands
 * the file paths to the Word document generator. The section builders add headings, text, tables,
 * images and pie charts, each guarded by checks on which data fields are present.
 * Globals.CancelAnalysis is shared by every step and stops later ones, and Globals.s_batchMode
 * suppresses prompts.
 */

using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using TorroTec;
using static CALNEVIO.Globals;
using DocumentFormat.OpenXml.Presentation;

namespace CALNEVIO
{
    partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        /// <summary>
        /// Raised with summary progress text. The event is static, so subscribers receive messages
        /// from every report run, not from one instance.
        /// </summary>
        public delegate void ReportSummaryProgressMessageEventHandler(string message);
        public static event ReportSummaryProgressMessageEventHandler ReportSummaryProgressMessage;
        /// <summary>
        /// Signature for progress updates: whether progress is shown, the status text, and a step
        /// count that is -1 when the caller gives none.
        /// </summary>
        public delegate void ReportProgressEventHandler(bool show, string status, long steps = -1);
        public static event ReportProgressEventHandler ReportProgress;

        /// <summary>
        /// The document is never written straight to the requested file. generateDocument receives
        /// an AnalysisExportFiles that points at a temporary file supplied by the publisher. That
        /// file is finalized before publishing, and matchLegacyTableLayout is passed through to the
        /// field finalizer.
        /// </summary>
        private static void GenerateAndPublishWordReport(AnalysisExportFiles outputFile, bool outputExists, Action<AnalysisExportFiles> generateDocument, bool matchLegacyTableLayout = false)
        {
            // The target path is joined from the export folder and file name. It is also the path
            // offered to the user for opening afterwards.
            string outputFilePath = System.IO.Path.Combine(outputFile.FirstExportFilePath, outputFile.FirstExportFileName);
            try
            {
                // Four callbacks are handed to the publisher: build the content, finalize it, poll
                // Globals.CancelAnalysis, and report that the output file is being created. Its
                // boolean result decides whether opening the file is offered.
                bool openOutput = WordReportPublisher.CreateAndPublish(
                    outputFilePath,
                    outputExists,
                    temporaryPath =>
                    {
                        // A single-file Word export descriptor is built around the temporary path,
                        // so the generator writes there. The folder part keeps a trailing
                        // separator, and the file name is held separately.
                        AnalysisExportFiles temporaryOutput = new AnalysisExportFiles
                        {
                            OutputFileFormat = DataFileFormats.Word,
                            NumExportFiles = 1,
                            FirstExportFilePath = System.IO.Path.GetDirectoryName(temporaryPath) + System.IO.Path.DirectorySeparatorChar,
                            FirstExportFileName = System.IO.Path.GetFileName(temporaryPath)
                        };

                        // Runs the caller's content builder against the temporary descriptor. For
                        // the data quality report this is GenerateDataQualityReport.
                        generateDocument(temporaryOutput);
                    },
                    temporaryPath =>
                    {
                        // The status is shown before the finalizer rewrites the temporary
                        // document, so the user sees why the run pauses.
                        ReportProgress?.Invoke(true, TorroTec.TorroTec_Resources.Resources.FinalizingDocument);
                        WordFieldFinalizer.FinalizeDocument(temporaryPath, matchLegacyTableLayout);
                    },
                    () => Globals.CancelAnalysis,
                    () => ReportProgress?.Invoke(true, TorroTec.TorroTec_Resources.Resources.CreatingOutputFile));

                // In batch mode the user is never asked to open the file, even when the publisher
                // reports that it could be opened.
                if (openOutput && !Globals.s_batchMode)
                {
                    WordLibrary.AskOpenWordFile(outputFilePath);
                }
            }
            catch
            {
                // Any failure sets the shared cancel flag so that later steps checking it stop.
                // The bare throw then rethrows the original exception with its stack trace intact.
                Globals.CancelAnalysis = true;
                throw;
            }
        }

        /// <summary>
        /// Report on Antimicrobial Resistance Data Quality
        /// </summary>
        /// <param name="outputFile">Where to write the word document.</param>
        /// <param name="inputDataFiles">Input data files analyzed in this report.</param>
        /// <param name="reportPath">Path to the analysis report.</param>
        /// <param name="reportName">The name of the analysis report.</param>
        /// <param name="confirmedOverwritePath">A full output path for which replacing the file was already confirmed.</param>
        public static void GenerateAndPublishDataQualityReport(AnalysisExportFiles outputFile, FileNameInfo[] inputDataFiles, string reportPath, string reportName, string confirmedOverwritePath = null)
        {
            // If an earlier step already cancelled, nothing is prompted, analysed or written.
            if (Globals.CancelAnalysis)
            {
                // Skip processing
            }
            else
            {
                // Prompt to replace the file if it already exists.
                bool existsFlag = false;
                // The return value decides whether the output already exists and so whether a
                // replace prompt may be needed.
                bool outputExists = modDatabaseTools.FileExists(outputFile.FirstExportFilePath, outputFile.FirstExportFileName, false, ref existsFlag);
                // Both paths are compared as full paths, ignoring case, so a prior confirmation
                // still counts when the spelling differs. For example, "C:\Out\dq.docx" matches a
                // confirmed "c:\out\DQ.DOCX".
                string resolvedOutputPath = System.IO.Path.GetFullPath(System.IO.Path.Combine(outputFile.FirstExportFilePath, outputFile.FirstExportFileName));
                bool outputOverwriteConfirmed = !string.IsNullOrEmpty(confirmedOverwritePath) &&
                                                string.Equals(resolvedOutputPath, confirmedOverwritePath, StringComparison.OrdinalIgnoreCase);
                // The prompt is shown only when the file exists, the run is interactive and the
                // path was not already confirmed. A refusal sets the cancel flag and returns
                // before anything is written.
                if (outputExists && !Globals.s_batchMode && !outputOverwriteConfirmed && !FileHelper.ConfirmReplace(outputFile.FirstExportFilePath, outputFile.FirstExportFileName))
                {
                    Globals.CancelAnalysis = true;
                    return;
                }

                // This report asks the finalizer for the legacy table layout. The content builder
                // runs only inside the publisher's temporary-file step.
                GenerateAndPublishWordReport(outputFile, outputExists, temporaryOutput =>
                {
                    GenerateDataQualityReport(temporaryOutput, inputDataFiles, reportPath, reportName);
                }, matchLegacyTableLayout: true);
            }
        }

        /// <summary>
        /// Runs the analysis report and generates the data quality Word document.
        /// </summary>
        /// <param name="wordDocumentOutputFileInfo">Where to write the word document.</param>
        /// <param name="inputDataFiles">Input data files analyzed in this report.</param>
        /// <param name="reportPath">Path to the analysis report.</param>
        /// <param name="reportName">The name of the analysis report.</param>
        public static void GenerateDataQualityReport(
            AnalysisExportFiles wordDocumentOutputFileInfo,
            TorroTec.FileNameInfo[] inputDataFiles,
            string reportPath,
            string reportName
            )
        {
            // Prompt to replace the file if it already exists.
            bool outputExists = false;
            // When the descriptor's file exists, ReplaceFile handles it, prompting only outside
            // batch mode. A refusal sets the cancel flag, and that flag makes both blocks below
            // skip the analysis and the document generation.
            if (modDatabaseTools.FileExists(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, false, ref outputExists))
            {
                if (!FileHelper.ReplaceFile(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, !Globals.s_batchMode))
                {
                    Globals.CancelAnalysis = true;
                }
            }

            // Read the analysis report into the selected analysis types.
            AnalysisExportFiles analysisOutputFile = new AnalysisExportFiles();
            // Both arrays have length 2, but only index 1 is filled, and index 0 keeps its
            // default. Slot 1 names the saved analysis report and marks it as checked so that it
            // is run.
            var options = new ReportComponent[2];
            var checkedReports = new bool[2];
            options[1].ComponentFilePath = reportPath;
            options[1].ComponentFileName = reportName;
            checkedReports[1] = true;

            if (!Globals.CancelAnalysis)
            {
                // Resets the shared global analysis state and the cluster count before the saved
                // report is read, so values left from an earlier run do not carry over.
                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions,
                    ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles,
                    ref Globals.s_analysisClusterDetectionOptions);
                Globals.s_saTScanClusterCount = 0;

                // The command starts as QUICK_ANALYSIS. It and the following values are passed by
                // reference, so ReadRunReport may replace them.
                string selectedCommand = "QUICK_ANALYSIS";
                Criteria[] criteria = new Criteria[1];
                OutputModes selectedOutputMode = OutputModes.NotSet;
                bool useInvalidIsolates = true;
                bool showDefinedOutputFiles = true;
                int organismCount = 0;
                // Reads and runs the saved report named by reportPath and reportName over
                // inputDataFiles. The analysis output descriptor goes in analysisOutputFile, and
                // the trailing literal arguments are passed exactly as shown.
                // The saved report's macros write their tables to the temporary files folder.
                string existingOutputPath = Globals.s_applicationOutputPathCurrent;
                Globals.s_applicationOutputPathCurrent = Globals.TemporaryFilesPath;
                try
                {
                    modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref selectedCommand, ref reportPath, reportName, ref options, ref checkedReports,
                        ref inputDataFiles, ref criteria, ref selectedOutputMode, ref analysisOutputFile, ref useInvalidIsolates,
                        ref showDefinedOutputFiles, ref organismCount, -1, false, DateTime.MinValue, DateTime.MinValue, -1, true, 20, 20, false, 0);
                }
                finally
                {
                    Globals.s_applicationOutputPathCurrent = existingOutputPath;
                }
            }

            // The cancel flag is checked again because the analysis run may have set it, and in
            // that case no document is generated.
            if (!Globals.CancelAnalysis)
            {
                ReportSummaryProgressMessage?.Invoke(TorroTec.TorroTec_Resources.Resources.GeneratingTheMicrosoftWordDocument);
                // Element 0 of inputDataFiles is skipped, matching the index-1 convention used for
                // the report arrays. For example, an array of three entries gives the document
                // generator two file paths.
                DataQualityReport.GenerateDataQualityWordDocument(wordDocumentOutputFileInfo, inputDataFiles.Skip(1).Select(f => f.FullPath).ToList());
            }
        }

        /// <summary>
        /// Adds the data volume section to the document.
        /// </summary>
        /// <param name="wordDoc">The document in input</param>
        /// <param name="laboratoryCount">The number of laboratories in the data.</param>
        /// <param name="humanDocument">True for human data, false for animal data.</param>
        /// <param name="includeCompletenessAndValiditySection">Whether to add the data completeness and validity subsection.</param>
        /// <param name="inputFileList">The input data files.</param>
        private static void AddDataVolumeSection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc, int laboratoryCount, bool humanDocument, bool includeCompletenessAndValiditySection, List<string> inputFileList = null)
        {
            // Shows the data volume status while this section is built.
            ReportProgress?.Invoke(true, TorroTec.TorroTec_Resources.Resources.DataVolume);

            AddSection(wordDoc); // Portrait

            // With the completeness subsection, volume becomes subsection 1.1 under a combined
            // heading 1, and completeness later becomes 1.2. Without it, volume is heading 1 by
            // itself.
            if (includeCompletenessAndValiditySection)
            {
                AddParagraph(wordDoc, "1. " + TorroTec.TorroTec_Resources.Resources.DataVolumeAndDataFieldStatistics, "Heading1");
                AddParagraph(wordDoc, "1.1 " + TorroTec.TorroTec_Resources.Resources.DataVolume, "Heading2", true);
            }
            else
            {
                AddParagraph(wordDoc, "1. " + TorroTec.TorroTec_Resources.Resources.DataVolume, "Heading1");
            }

            AddParagraph(wordDoc, "Documenting the volume of testing performed by a laboratory is useful for monitoring changes in sampling practices over time and for comparing the workloads between laboratories.  One may also identify time periods where data entry is incomplete, and many laboratories experienced a significant decrease in bacteriological testing in April 2020 with the arrival of COVID-19.", "Normal", true);
            AddParagraph(wordDoc, "Some laboratories enter all bacteriological results into CALNEVIO, whereas other only enter the results for positive samples. Some laboratories enter the results from other laboratory sections, including mycology, parasitology, and virology.", "Normal", true);

            // The laboratory-by-year table needs both the laboratory and specimen date fields.
            // Otherwise the introductory text stands alone.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate))
            {
                // Interaction.IIf returns an object, hence the ToString call. humanDocument
                // chooses between patient and animal wording.
                AddParagraph(wordDoc, Interaction.IIf(
                    humanDocument,
                    "The below table and figure present the number of isolate records and the number of patients over time.",
                    "The below table and figure present the number of isolate records and the number of animals over time.").ToString(),
                    "Normal", true);
                // The table file must be generated before AddTableFromFile reads it. The flag is
                // true only for more than one laboratory: one laboratory gives false, three give
                // true.
                GenerateTopFiveLabsBySpecimenYearTable(laboratoryCount > 1);
                AddTableFromFile(wordDoc, Tables.LaboratoryBySpecimenYear, Interaction.IIf(
                    humanDocument,
                    "The number of isolates and patients by laboratory over time. For each time period, the numbers indicate the number of patient records, including negative results.",
                    "The number of isolates and animals by laboratory over time. For each time period, the numbers indicate the number of animal records, including negative results.").ToString(),
                    true, false, true, false, false, false);
            }

            // The monthly graph and the records-per-patient text depend on the country and
            // specimen date fields, not on the laboratory field. They can therefore appear without
            // the table above.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Hidden.Country_A, CommonFields.Specimen.SpecimenDate))
            {
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.CountryBySpecimenMonthGraph.FileName, alignment: DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center, caption: "The distribution of isolates over time, including negative results.");

                AddParagraph(wordDoc, Interaction.IIf(
                    humanDocument,
                    "The table includes the average number of isolate records per patient. This metric quantifies how often patients have multiple samples taken over time. In low-resource settings, this number is typically between 1.1 and 1.5 isolates per patient. A lower number may indicate that there are few patients with multiple samples, but it may also suggest that there are no meaningful identification numbers that can be used to track patients over time. A higher number may suggest one of two problems:  1) identification numbers are reused for different patients over time; or 2) there may be a problem in the data export from a laboratory information system or in the BacLink configuration.",
                    "The table includes the average number of isolate records per animal. This metric quantifies how often animals have multiple samples taken over time. In low-resource settings, this number is typically between 1.1 and 1.5 isolates per animal. A lower number may indicate that there are few animals with multiple samples, but it may also suggest that there are no meaningful identification numbers that can be used to track animals over time. A higher number may suggest one of two problems:  1) identification numbers are reused for different animals over time; or 2) there may be a problem in the data export from a laboratory information system or in the BacLink configuration.").ToString(),
                    "Normal", true);
            }

            // The completeness subsection is numbered 1.2 and receives inputFileList, which is
            // null when the caller omits it.
            if (includeCompletenessAndValiditySection)
            {
                DataCompletenessAndValiditySubsection(wordDoc, "1.2", inputFileList);
            }
        }

        /// <summary>
        /// Adds the patient and sample details section to the document.
        /// </summary>
        /// <param name="wordDoc">The document in input</param>
        private static void PatientAndSampleDetailsSection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
        {
            // Shows the patient and sample details status while this section is built.
            ReportProgress?.Invoke(true, TorroTec.TorroTec_Resources.Resources.PatientAndSampleDetails);

            AddSection(wordDoc); // Portrait

            // Numbering is fixed at 2, whichever form the volume section took.
            AddParagraph(wordDoc, "2. " + TorroTec.TorroTec_Resources.Resources.PatientAndSampleDetails, "Heading1");
            AddParagraph(wordDoc, "2.1 " + TorroTec.TorroTec_Resources.Resources.PatientDemographics, "Heading2", true);

            // The sex summary needs only the sex field. Age is checked separately below.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Origin.Sex))
            {
                AddParagraph(wordDoc, "The distribution of patients by sex and age group is displayed in the below figures.", "Normal", true);

                string girlsSummary = string.Empty, boysSummary = string.Empty;
                string girlsMedianSummary = string.Empty, boysMedianSummary = string.Empty;
                // Both helpers fill their strings by reference. The strings start empty, so any
                // value a helper leaves unset prints as empty text in the list.
                GenerateMaleAndFemalePercentagesAndMedianAges(ref girlsSummary, ref boysSummary);

                GenerateMedianAges(ref girlsMedianSummary, ref boysMedianSummary);

                // A four-entry list: the sex line and the median age line, each followed by a
                // tab-indented explanatory paragraph.
                AddList(wordDoc, new string[]
                {
                    TorroTec.TorroTec_Resources.Resources.Sex + ": " + TorroTec.TorroTec_Resources.Resources.Male + string.Format(" - {0}, ", girlsSummary) + TorroTec.TorroTec_Resources.Resources.Female + string.Format(" - {0}", boysSummary),
                    "\tIn many countries, the number of isolates from female patients exceeds the number of isolates from male patients for a number of reasons:  1) a large proportion of laboratory samples are often from urinary tract infections in women; 2) women may seek medical assistance more frequently than men; and 3) in many countries, women have a longer lifespan than men.",
                    TorroTec.TorroTec_Resources.Resources.MedianAgeGroup + ": " + TorroTec.TorroTec_Resources.Resources.Male + string.Format(" = {0}, ", girlsMedianSummary) + TorroTec.TorroTec_Resources.Resources.Female + string.Format(" = {0}", boysMedianSummary),
                    "\tThe age distribution will reflect the patient population served by the laboratory."
                }, true);
            }

            // The age and sex graphs need both fields. The caption is attached only to the second
            // image, so it labels the pair.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Origin.Age, CommonFields.Origin.Sex))
            {
                AddParagraph(wordDoc, "The age distribution will reflect the patient population served by the laboratory.", "Normal", true);
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.SexAndAgeGroup_FemaleGraph.FileName, alignment: DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center);
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.SexAndAgeGroup_MaleGraph.FileName, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center, "Distribution of the number of patients by sex and age group", false, true);
            }

            // The location heading and its introduction are always added, even when neither
            // location table below is produced.
            AddParagraph(wordDoc, "2.2 Location details", "Heading2", true);
            AddParagraph(wordDoc, "The distributions of patients by top ten \"location\" and \"location type\" are displayed below. The location generally refers to the specific location where samples are collected, such as \"Neurology\", \"Diabetes clinic\", or the name of a town, farm, restaurant, or environmental site.", "Normal", true);
            AddParagraph(wordDoc, "Location type is a category of location such as \"inpatient\", \"outpatient\", \"farm\", \"restaurant\", or \"river\". The use of standard CALNEVIO codes is recommended to facilitate comparison of results between laboratories, but this is not required.", "Normal", true);
            // The by-sex location table is preferred when the sex field exists, with the plain
            // table as a fallback, so at most one location table is added. Each generator writes
            // its file before the table is read.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Location.Ward, CommonFields.Origin.Sex))
            {
                GenerateTopTenLocationsBySexFile();
                AddTableFromFile(wordDoc, Tables.TopTenLocationsBySex, "The distribution of isolates and patients by location. The location codes are those used by the laboratory to identify the specimen collection site.", true, false, true, false, false, false);
            }
            else if (MinimumFieldsPresent(wordDoc, CommonFields.Location.Ward))
            {
                GenerateTopTenLocationsFile();
                AddTableFromFile(wordDoc, Tables.TopTenLocations, "The distribution of isolates and patients by location. The location codes are those used by the laboratory to identify the specimen collection site.", true, false, true, false, false, false);
            }

            // The location type tables use the same fallback. The by-sex and plain variants sort
            // different summary tables into different filtered files.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Location.WardType, CommonFields.Origin.Sex))
            {
                GenerateSortedIsolateListingSummaryBySex(AnalysisOutputFiles.Tables.IsolateListingSummary.LocationTypeBySex, FilteredOutputFiles.SortedLocationTypesBySex);
                AddTableFromFile(wordDoc, Tables.SortedLocationTypesBySex, "The distribution of isolates and patients by location type. The user of standard CALNEVIO location types is recommended to facilitate comparisons with other laboratories, but is not required.", true, false, true, false, false, false);
            }
            else if (MinimumFieldsPresent(wordDoc, CommonFields.Location.WardType))
            {
                GenerateSortedIsolateListingSummary(AnalysisOutputFiles.Tables.IsolateListingSummary.LocationType, FilteredOutputFiles.SortedLocationTypes);
                AddTableFromFile(wordDoc, Tables.SortedLocationTypes, "The distribution of isolates and patients by location type. The user of standard CALNEVIO location types is recommended to facilitate comparisons with other laboratories, but is not required.", true, false, true, false, false, false);
            }

            // The sample heading is always added. Each item under it depends on its own field
            // check.
            AddParagraph(wordDoc, "2.3 Sample details", "Heading2", true);
            if (MinimumFieldsPresent(wordDoc, CommonFields.Hidden.SpecimenTypeNumeric, CommonFields.Origin.Sex))
            {
                // The last argument limits the sorted output to ten specimen types, matching the
                // top-ten file that is then read.
                GenerateSortedIsolateListingSummaryBySex(AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenTypesBySex, FilteredOutputFiles.TopTenSpecimenTypesBySex, 10);
                AddTableFromFile(wordDoc, Tables.TopTenSpecimenTypesBySex, "The distribution of specimen types by sex.", true, false, true, false, false, false);
            }

            // The overall specimen category pie needs the organism and specimen type fields. The
            // category files are generated first, and the pie reads the totals file and writes the
            // chart file.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric))
            {
                AddParagraph(wordDoc, "As displayed in the below figure, CALNEVIO specimen types can be grouped into eight broad categories: Blood, Genital, Respiratory, Soft tissue and body fluids, Stool, Urine, Other, and Unknown.", "Normal", true);
                GenerateSpecimenCategoryFiles();
                AddPieChart(wordDoc, FilteredOutputFiles.SpecimenCategoryTotals.FileName, PieCharts.SpecimenCategorySummary.FileName, TorroTec.TorroTec_Resources.Resources.PercentageOfIsolatesBySpecimenCategory, WordReportLibrary.DefaultGraphHeight, WordReportLibrary.WideGraphWidth, 0, 1, "The figure shows the percentage of isolates stratified by specimen category.", true, true, false, 8, false);
            }

            // The female and male pies also need the sex field. One generator call produces both
            // totals files, which the two charts then read.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric, CommonFields.Origin.Sex))
            {
                GenerateSpecimenCategoryBySexFiles();
                AddPieChart(wordDoc, FilteredOutputFiles.SpecimenCategoryFemaleTotals.FileName, PieCharts.SpecimenCategoryFemaleSummary.FileName, TorroTec.TorroTec_Resources.Resources.PercentageOfIsolatesBySpecimenCategoryAmongFemales, WordReportLibrary.DefaultGraphHeight, WordReportLibrary.WideGraphWidth, 0, 1, "The figure shows the percentage of isolates stratified by specimen category among females", true, true, false, 8, false);
                AddPieChart(wordDoc, FilteredOutputFiles.SpecimenCategoryMaleTotals.FileName, PieCharts.SpecimenCategoryMaleSummary.FileName, TorroTec.TorroTec_Resources.Resources.PercentageOfIsolatesBySpecimenCategoryAmongMales, WordReportLibrary.DefaultGraphHeight, WordReportLibrary.WideGraphWidth, 0, 1, "The figure shows the percentage of isolates stratified by specimen category among males", true, true, false, 8, false);
            }

            // The urine age group graphs need the organism, sex and age fields. Only the second
            // image carries the caption, so it labels both.
            if (MinimumFieldsPresent(wordDoc, CommonFields.Microbiology.Organism, CommonFields.Origin.Sex, CommonFields.Origin.Age))
            {
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.AgeGroupsForUrineFemale.FileName, alignment: DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center);
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.AgeGroupsForUrineMale.FileName, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center, "The distribution of urine isolates by age group.", false, true);
            }
        }
    }
}
