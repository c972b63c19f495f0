/*
 * Builds the data quality Word report and publishes it to the requested location.
 * GenerateAndPublishDataQualityReport checks for an existing output file and asks about replacing
 * it, then passes a generator to GenerateAndPublishWordReport. That method has WordReportPublisher
 * build the document at a temporary path, finalize its fields and then publish it. The generator,
 * GenerateDataQualityReport, initializes the global analysis state, runs the quick analysis that
 * writes the summary tables and graphs, and then builds the Word document from those files. The
 * section builders add headings, text, tables, images and pie charts, each behind a check that the
 * fields it needs are present. Globals.CancelAnalysis carries cancellation between the entry
 * points, the generator and the publisher.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TorroTec;
using TorroTec.TorroTec_Resources;
using METIS;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml.Spreadsheet;
using System.IO;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Linq.Expressions;

namespace CALNEVIO
{
    partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        /// <summary>
        /// Wraps document generation in WordReportPublisher.CreateAndPublish, supplying four
        /// callbacks: one builds the document at a temporary path, one finalizes that temporary
        /// file, one reports cancellation from Globals.CancelAnalysis, and one raises the "creating
        /// output file" progress message.
        /// </summary>
        private static void GenerateAndPublishWordReport(
            AnalysisExportFiles outputFile,
            bool outputExists,
            Action<AnalysisExportFiles> generateDocument,
            bool matchLegacyTableLayout = false)
        {
            // This is the destination handed to the publisher and offered for opening afterwards;
            // the generator itself only ever receives the temporary path.
            var requestedOutputPath = Path.Combine(
                outputFile.FirstExportFilePath,
                outputFile.FirstExportFileName);

            try
            {
                var published = WordReportPublisher.CreateAndPublish(
                    requestedOutputPath,
                    outputExists,
                    temporaryPath =>
                    {
                        // A one-file Word export record pointing at the temporary file, so
                        // generateDocument can treat it exactly like a real output record.
                        var temporaryOutput = new AnalysisExportFiles
                        {
                            OutputFileFormat = DataFileFormats.Word,
                            NumExportFiles = 1,
                            FirstExportFilePath = Path.GetDirectoryName(temporaryPath)
                                + Path.DirectorySeparatorChar,
                            FirstExportFileName = Path.GetFileName(temporaryPath)
                        };

                        // The generator writes the whole document into the temporary file;
                        // finalization below then runs on that same file.
                        generateDocument(temporaryOutput);
                    },
                    temporaryPath =>
                    {
                        ReportProgress?.Invoke(
                            true,
                            Resources.FinalizingDocument,
                            -1);

                        // Field finalization is applied to the temporary file, using the caller's
                        // table-layout flag, so the published copy already contains the finalized
                        // fields.
                        WordFieldFinalizer.FinalizeDocument(
                            temporaryPath,
                            matchLegacyTableLayout);
                    },
                    () => { return Globals.CancelAnalysis; },
                    () =>
                    {
                        // Progress message raised by the publisher's last callback.
                        ReportProgress?.Invoke(
                            true,
                            Resources.CreatingOutputFile,
                            -1);
                    });

                // The user is offered the finished file only when the publisher reports success
                // and the run is interactive; batch runs never prompt.
                if (published && !Globals.s_batchMode)
                {
                    WordLibrary.AskOpenWordFile(requestedOutputPath);
                }
            }
            catch
            {
                // Any failure sets the shared cancel flag so later analysis steps stop; the bare
                // throw rethrows the original exception with its stack trace.
                Globals.CancelAnalysis = true;
                throw;
            }
        }
        /// <summary>
        /// Entry point for the data quality report. confirmedOverwritePath lets a caller that has
        /// already confirmed replacing this exact file skip a second prompt.
        /// </summary>
        public static void GenerateAndPublishDataQualityReport(
            AnalysisExportFiles outputFile,
            FileNameInfo[] inputDataFiles,
            string reportPath,
            string reportName,
            string confirmedOverwritePath = null)
        {
            // A cancellation raised earlier in the run means no report and no prompt.
            if (Globals.CancelAnalysis)
            {
                return;
            }

            var fileExists = false;
            // The existence check uses the final destination, not the temporary path the generator
            // later writes to.
            var outputExists = modDatabaseTools.FileExists(
                outputFile.FirstExportFilePath,
                outputFile.FirstExportFileName,
                false,
                ref fileExists);

            // GetFullPath turns a relative path into an absolute one, so it can be compared with
            // an already confirmed absolute path.
            var requestedPath = Path.GetFullPath(Path.Combine(
                outputFile.FirstExportFilePath,
                outputFile.FirstExportFileName));
            // The match ignores case. Example: confirmed "C:\Reports\dq.docx" and requested
            // "c:\reports\DQ.docx" count as the same file, so the replace prompt is skipped.
            var legacyOverwriteAlreadyConfirmed =
                !string.IsNullOrEmpty(confirmedOverwritePath)
                && string.Equals(
                    requestedPath,
                    confirmedOverwritePath,
                    StringComparison.OrdinalIgnoreCase);

            // The replace prompt appears only when the file exists, the run is interactive, and no
            // matching confirmation was passed in; batch runs proceed without asking and
            // overwrite.
            if (outputExists
                && !Globals.s_batchMode
                && !legacyOverwriteAlreadyConfirmed
                && !FileHelper.ConfirmReplace(
                    outputFile.FirstExportFilePath,
                    outputFile.FirstExportFileName))
            {
                // Declining the replacement cancels the whole analysis, not just this report.
                Globals.CancelAnalysis = true;
                return;
            }

            // The generator lambda captures the input files and report location; the final true
            // asks the finalizer to use its legacy table layout.
            GenerateAndPublishWordReport(
                outputFile,
                outputExists,
                temporaryOutput => GenerateDataQualityReport(
                    temporaryOutput,
                    inputDataFiles,
                    reportPath,
                    reportName),
                true);
        }

        /// <summary>
        /// Static events: handlers stay attached across every report until they are removed.
        /// </summary>
        public static event ReportSummaryProgressMessageEventHandler ReportSummaryProgressMessage;
        public static event ReportProgressEventHandler ReportProgress;
        /// <summary>
        /// Runs the quick analysis that writes the summary tables and graphs, then builds the Word
        /// document at the given output location. Called through
        /// GenerateAndPublishDataQualityReport, that location is the publisher's temporary file.
        /// </summary>
        public static void GenerateDataQualityReport(AnalysisExportFiles wordDocumentOutputFileInfo, FileNameInfo[] inputDataFiles, string reportPath, string reportName)
        {
            var fExist = false;

            // Checks whichever path this method was given, which is the temporary file when the
            // publisher is the caller.
            if (modDatabaseTools.FileExists(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, false, ref fExist))
            {
                // The replace prompt appears only in interactive runs; a refusal sets the cancel
                // flag, which skips both the analysis and the document steps below.
                if (!FileHelper.ReplaceFile(
                    wordDocumentOutputFileInfo.FirstExportFilePath,
                    wordDocumentOutputFileInfo.FirstExportFileName,
                    !Globals.s_batchMode))
                {
                    Globals.CancelAnalysis = true;
                }
            }

            #region Create Report Components
            var reportFileInfo = new AnalysisExportFiles();
            // Two slots, but only slot 1 is filled here; slot 0 keeps its default value when
            // passed to ReadRunReport.
            var SummaryReportComponentFiles = new ReportComponent[2];
            var graphFiles = new bool[2];
            // The report definition named by the caller is the component the analysis runs.
            SummaryReportComponentFiles[1].ComponentFilePath = reportPath;
            SummaryReportComponentFiles[1].ComponentFileName = reportName;
            graphFiles[1] = true;
            #endregion

            // Component setup above still runs when cancelled; only the analysis is skipped.
            if (!Globals.CancelAnalysis)
            {
                #region DQ Calculations
                // Every argument is a shared global passed by reference, so the analysis and
                // export settings the run uses are those this call leaves in Globals.
                modAnalysisRoutines.InitializeAnalysis(
                    ref Globals.Analysis,
                    ref Globals.s_analysisOptions,
                    ref Globals.s_analysisAlerts,
                    ref Globals.s_analysisExportFiles,
                    ref Globals.s_analysisClusterDetectionOptions);
                // The cluster count is zeroed before the run.
                Globals.s_saTScanClusterCount = 0;
                // Run Isolate Listing Summary report and Data quality report (DQ uses the files produced by Isolate Listing Summary)
                var reportName1 = "QUICK_ANALYSIS";
                var phenotypes = new Criteria[1];
                var outputMode = OutputModes.NotSet;
                var noInequalities = true;
                var binaryEndpoints = true;
                var tablesCreated = 0;
                // Every argument is passed by reference, so reportPath, inputDataFiles and the
                // component arrays may hold different values after this call. That matters because
                // inputDataFiles is read again below.
                modAnalysisRoutines.MacroAnalyses.ReadRunReport(
                    ref reportName1,
                    ref reportPath,
                    reportName,
                    ref SummaryReportComponentFiles,
                    ref graphFiles,
                    ref inputDataFiles,
                    ref phenotypes,
                    ref outputMode,
                    ref reportFileInfo,
                    ref noInequalities,
                    ref binaryEndpoints,
                    ref tablesCreated);
                #endregion
            }
            // The flag is checked again because the analysis itself can set it; the Word document
            // is then not generated.
            if (!Globals.CancelAnalysis)
            {
                ReportSummaryProgressMessage?.Invoke(Resources.GeneratingTheMicrosoftWordDocument);
                // The first entry of inputDataFiles is not passed on; only the full paths from
                // index 1 onward reach the document generator.
                DataQualityReport.GenerateDataQualityWordDocument(wordDocumentOutputFileInfo, inputDataFiles.Skip(1).Select(f => f.FullPath).ToList());
            }
        }

        #region Document Outline
        // Data Volume
        // - How many organisms, specimens, patients were included in the analysis?
        // - What was the volume of antimicrobial testing?
        // - One or more graphs (figures)
        // Data Completeness
        // - What percentage of records are complete for all critical fields?
        // - How many entries are using orphan patient IDs, environmental locations, or unknown organisms?
        // - The latitude and longitude of antimicrobial treatment centers is also documented in the other data quality indicators summary. More local geospatial data can include health posts, sentinel sites, and regional hospitals.
        // - Tables with flags indicating important data quality problems
        // Yearly Antimicrobial Resistance by Sex and Age Groups
        #endregion

        private static void AddDataVolumeSection(WordprocessingDocument wordDoc, int laboratoryCount, bool humanDocument, bool includeCompletenessAndValiditySection, List<string> inputFileList = null)
        {
            // Data Volume
            ReportProgress?.Invoke(true, Resources.DataVolume, -1);
            // The section is added before its headings so that the headings start the new section.
            AddSection(wordDoc);
            // With the completeness subsection, data volume becomes subsection 1.1 under a broader
            // heading 1; without it, data volume is heading 1 itself.
            if (includeCompletenessAndValiditySection)
            {
                AddParagraph(wordDoc, "1. " + Resources.DataVolumeAndDataFieldStatistics, "Heading1");
                AddParagraph(wordDoc, "1.1 " + Resources.DataVolume, "Heading2", true);
            }
            else
            {
                AddParagraph(wordDoc, "1. " + Resources.DataVolume, "Heading1");
            }

            AddParagraph(wordDoc, "Documenting the volume of testing performed by a laboratory is useful for monitoring changes in sampling practices over time and for comparing the workloads between laboratories.  One may also identify time periods where data entry is incomplete, and many laboratories experienced a significant decrease in bacteriological testing in April 2020 with the arrival of COVID-19.", "Normal", true);
            AddParagraph(wordDoc, "Some laboratories enter all bacteriological results into CALNEVIO, whereas other only enter the results for positive samples. Some laboratories enter the results from other laboratory sections, including mycology, parasitology, and virology.", "Normal", true);

            // Generate sample details tables and graphs
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate }))
            {
                // The wording depends on humanDocument: patients for human data, animals
                // otherwise. The same choice is made for the table caption and the per-record
                // paragraph below.
                AddParagraph(wordDoc, (humanDocument ? "The below table and figure present the number of isolate records and the number of patients over time." : "The below table and figure present the number of isolate records and the number of animals over time.").ToString(), "Normal", true);
                // The argument is true only when the report covers more than one laboratory. The
                // table file is written just before AddTableFromFile reads it, so the two calls
                // must stay in this order.
                GenerateTopFiveLabsBySpecimenYearTable(laboratoryCount > 1);
                AddTableFromFile(wordDoc, Tables.LaboratoryBySpecimenYear,
                    (humanDocument ?
                        "The number of isolates and patients by laboratory over time. For each time period, the numbers indicate the number of patient records, including negative results."
                        : "The number of isolates and animals by laboratory over time. For each time period, the numbers indicate the number of animal records, including negative results.")
                    .ToString(), true, false);
            }
            // This check is independent of the one above, so the graph and the per-patient
            // paragraph can appear even when the laboratory table was left out.
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Hidden.Country_A, CommonFields.Specimen.SpecimenDate }))
            {
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.CountryBySpecimenMonthGraph.FileName, JustificationValues.Center, "The distribution of isolates over time, including negative results.", true, false);
                AddParagraph(wordDoc,
                    (humanDocument ?
                        "The table includes the average number of isolate records per patient. This metric quantifies how often patients have multiple samples taken over time. In low-resource settings, this number is typically between 1.1 and 1.5 isolates per patient. A lower number may indicate that there are few patients with multiple samples, but it may also suggest that there are no meaningful identification numbers that can be used to track patients over time. A higher number may suggest one of two problems:  1) identification numbers are reused for different patients over time; or 2) there may be a problem in the data export from a laboratory information system or in the BacLink configuration."
                        : "The table includes the average number of isolate records per animal. This metric quantifies how often animals have multiple samples taken over time. In low-resource settings, this number is typically between 1.1 and 1.5 isolates per animal. A lower number may indicate that there are few animals with multiple samples, but it may also suggest that there are no meaningful identification numbers that can be used to track animals over time. A higher number may suggest one of two problems:  1) identification numbers are reused for different animals over time; or 2) there may be a problem in the data export from a laboratory information system or in the BacLink configuration.")
                        .ToString()
                    , "Normal", true);
            }

            // Add data completeness and validity subsection
            if (includeCompletenessAndValiditySection)
            {
                // The subsection is numbered 1.2 to follow data volume's 1.1 heading above; the
                // input file list is passed through unchanged.
                DataCompletenessAndValiditySubsection(wordDoc: wordDoc, sectionNumber: "1.2", inputFileList);
            }
        }

        /// <summary>
        /// Adds section 2: patient demographics (2.1), location details (2.2) and sample details
        /// (2.3). Each table, graph and chart appears only when the fields it needs are present.
        /// </summary>
        private static void PatientAndSampleDetailsSection(WordprocessingDocument wordDoc)
        {
            ReportProgress?.Invoke(true, Resources.PatientAndSampleDetails, -1);

            AddSection(wordDoc);
            AddParagraph(wordDoc, "2. " + Resources.PatientAndSampleDetails, "Heading1");
            AddParagraph(wordDoc, "2.1 " + Resources.PatientDemographics, "Heading2", true);
            // Sex alone is enough for the counts list; the age images below need both age and sex.
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Origin.Sex }))
            {
                AddParagraph(wordDoc, "The distribution of patients by sex and age group is displayed in the below figures.", "Normal", true);
                var numFemales = string.Empty;
                var numMales = string.Empty;
                var medianAgeGroupMale = string.Empty;
                var medianAgeGroupFemale = string.Empty;

                // The helpers fill the empty strings by reference, and the list below writes them
                // into the text. Example: numMales "40%" would appear as "Male - 40%".
                GenerateMaleAndFemalePercentagesAndMedianAges(ref numMales, ref numFemales);
                GenerateMedianAges(ref medianAgeGroupMale, ref medianAgeGroupFemale);
                // The entries starting with a tab are explanation lines placed under the statistic
                // just before them.
                AddList(wordDoc, new[]
                {
                Resources.Sex + ": " + Resources.Male + $" - {numMales}, " + Resources.Female + $" - {numFemales}",
                "\tIn many countries, the number of isolates from female patients exceeds the number of isolates from male patients for a number of reasons:  1) a large proportion of laboratory samples are often from urinary tract infections in women; 2) women may seek medical assistance more frequently than men; and 3) in many countries, women have a longer lifespan than men.",
                Resources.MedianAgeGroup + ": " + Resources.Male + $" = {medianAgeGroupMale}, " + Resources.Female + $" = {medianAgeGroupFemale}",
                "\tThe age distribution will reflect the patient population served by the laboratory."
            },
                true);
            }
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Origin.Age, CommonFields.Origin.Sex }))
            {
                AddParagraph(wordDoc, "The age distribution will reflect the patient population served by the laboratory.", "Normal", true);
                // Only the second image of the female and male pair carries a caption, so the pair
                // shares one figure caption.
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.SexAndAgeGroup_FemaleGraph.FileName, JustificationValues.Center, "", true, false);
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.SexAndAgeGroup_MaleGraph.FileName, JustificationValues.Center, "Distribution of the number of patients by sex and age group", false, true);
            }
            AddParagraph(wordDoc, "2.2 Location details", "Heading2", true);
            AddParagraph(wordDoc, "The distributions of patients by top ten \"location\" and \"location type\" are displayed below. The location generally refers to the specific location where samples are collected, such as \"Neurology\", \"Diabetes clinic\", or the name of a town, farm, restaurant, or environmental site.", "Normal", true);
            AddParagraph(wordDoc, "Location type is a category of location such as \"inpatient\", \"outpatient\", \"farm\", \"restaurant\", or \"river\". The use of standard CALNEVIO codes is recommended to facilitate comparison of results between laboratories, but this is not required.", "Normal", true);
            // The else-if means only one location table is added: the by-sex table when sex is
            // present, otherwise the plain top-ten table.
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Location.Ward, CommonFields.Origin.Sex }))
            {
                GenerateTopTenLocationsBySexFile();
                AddTableFromFile(wordDoc, Tables.TopTenLocationsBySex, "The distribution of isolates and patients by location. The location codes are those used by the laboratory to identify the specimen collection site.", true, false);
            }
            else if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Location.Ward }))
            {
                GenerateTopTenLocationsFile();
                AddTableFromFile(wordDoc, Tables.TopTenLocations, "The distribution of isolates and patients by location. The location codes are those used by the laboratory to identify the specimen collection site.", true, false);
            }
            // Location types follow the same preference: the sorted by-sex table when sex is
            // present, otherwise the plain sorted table.
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Location.WardType, CommonFields.Origin.Sex }))
            {
                GenerateSortedIsolateListingSummaryBySex(AnalysisOutputFiles.Tables.IsolateListingSummary.LocationTypeBySex, FilteredOutputFiles.SortedLocationTypesBySex);
                AddTableFromFile(wordDoc, Tables.SortedLocationTypesBySex, "The distribution of isolates and patients by location type. The user of standard CALNEVIO location types is recommended to facilitate comparisons with other laboratories, but is not required.", true, false);
            }
            else if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Location.WardType }))
            {
                GenerateSortedIsolateListingSummary(AnalysisOutputFiles.Tables.IsolateListingSummary.LocationType, FilteredOutputFiles.SortedLocationTypes);
                AddTableFromFile(wordDoc, Tables.SortedLocationTypes, "The distribution of isolates and patients by location type. The user of standard CALNEVIO location types is recommended to facilitate comparisons with other laboratories, but is not required.", true, false);
            }

            AddParagraph(wordDoc, "2.3 Sample details", "Heading2", true);
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Hidden.SpecimenTypeNumeric, CommonFields.Origin.Sex }))
            {
                // The final argument limits the table to the ten most frequent specimen types,
                // matching the top-ten output file.
                GenerateSortedIsolateListingSummaryBySex(AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenTypesBySex, FilteredOutputFiles.TopTenSpecimenTypesBySex, 10);
                AddTableFromFile(wordDoc, Tables.TopTenSpecimenTypesBySex, "The distribution of specimen types by sex.", true, false);
            }
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric }))
            {
                AddParagraph(wordDoc, "As displayed in the below figure, CALNEVIO specimen types can be grouped into eight broad categories: Blood, Genital, Respiratory, Soft tissue and body fluids, Stool, Urine, Other, and Unknown.", "Normal", true);
                GenerateSpecimenCategoryFiles();
                // Each pie chart is built from rows 0 to 1 of the totals file that the generate
                // call just before it writes.
                AddPieChart(wordDoc, FilteredOutputFiles.SpecimenCategoryTotals.FileName, PieCharts.SpecimenCategorySummary.FileName, Resources.PercentageOfIsolatesBySpecimenCategory, DefaultGraphHeight, WideGraphWidth, pieChartDataStartRow: 0, pieChartDataEndRow: 1, caption: "The figure shows the percentage of isolates stratified by specimen category.", addCaptionLabel: true, captionAfter: true);
            }
            // Needs sex as well, because it splits the category totals into separate female and
            // male charts.
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric, CommonFields.Origin.Sex }))
            {
                GenerateSpecimenCategoryBySexFiles();
                AddPieChart(wordDoc, FilteredOutputFiles.SpecimenCategoryFemaleTotals.FileName, PieCharts.SpecimenCategoryFemaleSummary.FileName, Resources.PercentageOfIsolatesBySpecimenCategoryAmongFemales, DefaultGraphHeight, WideGraphWidth, pieChartDataStartRow: 0, pieChartDataEndRow: 1, caption: "The figure shows the percentage of isolates stratified by specimen category among females", addCaptionLabel: true, captionAfter: true);
                AddPieChart(wordDoc, FilteredOutputFiles.SpecimenCategoryMaleTotals.FileName, PieCharts.SpecimenCategoryMaleSummary.FileName, Resources.PercentageOfIsolatesBySpecimenCategoryAmongMales, DefaultGraphHeight, WideGraphWidth, pieChartDataStartRow: 0, pieChartDataEndRow: 1, caption: "The figure shows the percentage of isolates stratified by specimen category among males", addCaptionLabel: true, captionAfter: true);
            }
            // As with the demographics pair, only the male image of the urine age-group pair
            // carries the caption.
            if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Origin.Sex, CommonFields.Origin.Age }))
            {
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.AgeGroupsForUrineFemale.FileName, JustificationValues.Center, "", true, false);
                AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.AgeGroupsForUrineMale.FileName, JustificationValues.Center, "The distribution of urine isolates by age group.", false, true);
            }
        }
    }
}
