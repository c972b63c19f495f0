/*
 * Builds a Word surveillance report for a laboratory, started either from a batch command line or
 * from the routine that assembles the document. The batch entry reads a configuration file, an
 * output file and database files from fixed argument positions, loads the configuration, packs the
 * paths into export and input descriptors, and passes them to GenerateEpidemiologyReport before
 * deciding how to exit. The document routine creates the Word file, sets the default fonts, then
 * appends sections in a fixed order. Each section is a helper that starts a new section, writes a
 * heading and adds fixed text, lists, charts, tables or bracketed placeholders.
 * Globals.CancelAnalysis is the shared stop signal: each step runs only while it is false, and it
 * decides whether the document is saved and offered for opening.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms.DataVisualization.Charting;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        #region MIMETIA
        
        public partial class MIMETIA_EpidemiologyReport
        {
            #region Batch Mode

            /// <summary>
            /// Reads arguments by position: index 2 is the configuration file, index 3 the output
            /// file, and every index from 4 on is a database file. Indexes 0 and 1 are not read
            /// here. The array must hold at least four elements. Quote characters are stripped from
            /// each value used. If the configuration file does not exist or fails to load, the
            /// method returns without generating anything and without closing the application.
            /// </summary>
            public static void GenerateReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError = true)
            {
                // Get full path to configuration file
                string curArgument = DatabaseHelper.NullSafeString(commandLineArguments[2]).Replace("\"", string.Empty);

                // Check if configuration file exists
                if ((Path.IsPathRooted(curArgument) && File.Exists(curArgument)) || File.Exists(Globals.s_applicationConfigPath + curArgument))
                {
                    // Load configuration profile
                    if (Path.IsPathRooted(curArgument))
                    {
                        // Only the file name is stored here; ReadConfigurationFile reads from the
                        // config folder, so a rooted path names its own folder.
                        Globals.s_applicationConfigPath = Path.GetDirectoryName(Path.GetFullPath(curArgument)) + Path.DirectorySeparatorChar;
                        // GetFullPath normalises the rooted argument before it is split, so
                        // relative segments inside it are resolved before the folder and file name
                        // are taken apart.
                        Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(curArgument));
                    }
                    else
                    {
                        // A relative argument is looked up under the current configuration folder,
                        // which is left unchanged here; only the final file-name part is stored.
                        Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + curArgument));
                    }

                    // Loading must come after the folder and file name above are set. When it
                    // returns false the method ends with no report and no exit call.
                    if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                    {
                        // Get output path and file name
                        string outputFullName = DatabaseHelper.NullSafeString(commandLineArguments[3]).Replace("\"", string.Empty);
                        // The output location is resolved only after the configuration has loaded.
                        // A relative name is joined to the current output folder by plain
                        // concatenation, so that folder value needs a trailing separator. For
                        // example, "report.docx" with "C:\Out\" gives "C:\Out\report.docx".
                        if (!Path.IsPathRooted(outputFullName))
                        {
                            outputFullName = Globals.s_applicationOutputPathCurrent + outputFullName;
                        }

                        // Get all databases to process
                        List<string> databasePaths = new List<string>();
                        // Example: six arguments give loopTo 5, so indexes 4 and 5 become two
                        // database paths. With exactly four arguments the loop body never runs and
                        // the list stays empty.
                        var loopTo = commandLineArguments.Count() - 1;
                        for (int counter = 4; counter <= loopTo; counter++)
                        {
                            curArgument = DatabaseHelper.NullSafeString(commandLineArguments[counter]).Replace("\"", string.Empty);
                            if (!Path.IsPathRooted(curArgument))
                            {
                                // Relative database names are joined to the current data folder,
                                // again by concatenation.
                                curArgument = Globals.s_applicationDataPathCurrent + curArgument;
                            }

                            databasePaths.Add(curArgument);
                        }

                        // Convert the input files 
                        FileNameInfo[] inputFiles = new FileNameInfo[1];
                        var listInputFiles = new List<FileNameInfo>();
                        // The array starts with one default-valued slot, and AddRange copies that
                        // slot first. The final array therefore keeps that slot at index 0, with
                        // the database files from index 1 on. Two databases give a three-element
                        // array.
                        listInputFiles.AddRange(inputFiles);
                        // Each path is wrapped in a FileNameInfo, and argument order is kept.
                        listInputFiles.AddRange(databasePaths.Select(f => new FileNameInfo(f)));
                        inputFiles = listInputFiles.ToArray();

                        var exportFilesInfo = new AnalysisExportFiles();
                        // A single Word file is produced.
                        exportFilesInfo.OutputFileFormat = DataFileFormats.Word;
                        exportFilesInfo.NumExportFiles = 1;
                        // The folder keeps a trailing separator because the open prompt later
                        // joins folder and name by concatenation. For example,
                        // "C:\Out\report.docx" becomes folder "C:\Out\" and name "report.docx".
                        exportFilesInfo.FirstExportFilePath = Path.GetDirectoryName(outputFullName) + Conversions.ToString(Path.DirectorySeparatorChar);
                        exportFilesInfo.FirstExportFileName = Path.GetFileName(outputFullName);

                        // Generate the epidemiology report
                        GenerateEpidemiologyReport(exportFilesInfo, inputFiles, Globals.ApplicationStandardReportsMacroTemplatePath, ReportFileName);
                        // When terminateSystemOnError is false, control returns to the caller
                        // whatever the outcome. Otherwise the only success test is whether the
                        // output file exists afterwards.
                        if (terminateSystemOnError)
                        {
                            if (File.Exists(outputFullName))
                            {
                                CALNEVIO.CALNEVIO_Main.CloseApplication(string.Empty);
                            }
                            else
                            {
                                // The exit code is set before CloseApplication, so it is in place
                                // when the application shuts down with the error message.
                                Globals.s_batchModeExitCode = 1;
                                CALNEVIO.CALNEVIO_Main.CloseApplication(Resources.ThereWasAnErrorDuringTheConversion);
                            }
                        }
                    }
                }
            }
            
            #endregion
            
            #region Generate Epi_DQ Word Document

            /// <summary>
            /// Builds the report in section order. Each step runs only while Globals.CancelAnalysis
            /// is false. Any exit from the try block, including the early return, passes through
            /// finally. That block saves the document only when nothing was cancelled, always
            /// disposes it and cleans up Word, and asks to open the file only in interactive runs.
            /// </summary>
            private static void GenerateEpidemiologyWordDocument(AnalysisExportFiles wordDocumentOutputFileInfo)
            {
                // Progress is reported at four points: template creation, finalising, writing the
                // output file and freeing resources.
                EPI_DQ_ReportLibrary.ReportProgress?.Invoke(true, Resources.CreatingTheDocumentTemplate, -1L);
                WordprocessingDocument wordDoc = null;

                try
                {
                    _ = EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.Placeholder.FileName;
                    // The availability test short-circuits, so CreateDocument is not attempted
                    // when no compatible Word is available. Either failure sets the cancel flag,
                    // and the return still runs the finally block.
                    if (!WordLibrary.CompatibleMicrosoftWordAvailable || !WordLibrary.CreateDocument(ref wordDoc, wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName))
                    {
                        Globals.CancelAnalysis = true;
                        return;
                    }

                    // Ensure document parts and styles
                    EnsureDocumentParts(wordDoc);
                    // Every link in this chain may be null. If the styles part, the document
                    // defaults or the base run properties are absent, the default font and size
                    // are left untouched.
                    var runPropertiesBaseStyle = ((StylesPart)wordDoc.MainDocumentPart.StyleDefinitionsPart)?.Styles?.DocDefaults?.RunPropertiesDefault?.RunPropertiesBaseStyle;
                    if (runPropertiesBaseStyle is object)
                    {
                        runPropertiesBaseStyle.RunFonts = new RunFonts() 
                        { 
                            Ascii = Globals.s_analysisReportsFont.TheFontName, 
                            HighAnsi = Globals.s_analysisReportsFont.TheFontName, 
                            ComplexScript = Globals.s_analysisReportsFont.TheFontName 
                        };
                        // OpenXML stores font sizes in half-points, so the point size is doubled
                        // and rounded. Example: 10.5 points becomes "21" and 11 points becomes
                        // "22". Math.Round rounds halves to even, so 10.25 points gives 20.5,
                        // which becomes "20".
                        string fsStr = ((int)Math.Round(Globals.s_analysisReportsFont.TheFontSize * 2f)).ToString();
                        runPropertiesBaseStyle.FontSize = new FontSize { Val = fsStr };
                        runPropertiesBaseStyle.FontSizeComplexScript = new FontSizeComplexScript { Val = fsStr };
                    }

                    // Runs before any section is written. Because every later step checks
                    // CancelAnalysis, a cancel set here or in any section stops all remaining
                    // sections and the finalising steps.
                    EPI_DQ_ReportLibrary.GetLaboratoryCount();
                    if (!Globals.CancelAnalysis)
                    {
                        // The title page is passed section number 1 and the table of contents
                        // number 2. The sections after them open their own sections through
                        // AddSection.
                        MIMETIA_AddTitlePage(1, wordDoc);
                    }

                    if (!Globals.CancelAnalysis)
                    {
                        // Add table of contents
                        AddTableOfContents(2, wordDoc, false, false);
                    }

                    // The order of the following calls is the order in the document. The heading
                    // numbers "1." to "8." are literal text inside each helper, so moving a call
                    // reorders sections without renumbering them.
                    if (!Globals.CancelAnalysis)
                    {
                        // Add Content section
                        ContentSection(wordDoc);
                    }
                    
                    if (!Globals.CancelAnalysis)
                    {
                        // Add Exec Sum section
                        ExecutiveSummarySection(wordDoc);
                    }
                    
                    if (!Globals.CancelAnalysis)
                    {
                        // Add Abbreviations section
                        AbbreviationsSection(wordDoc);
                    }

                    if (!Globals.CancelAnalysis)
                    {
                        // Add Background section
                        BackgroundSection(wordDoc);
                    }
                    
                    if (!Globals.CancelAnalysis)
                    {
                        // Add Overview of laboratory section
                        OverviewOfLaboratory(wordDoc);
                    }

                    if (!Globals.CancelAnalysis)
                    {
                        // Add Quality assurance section
                        QualityAssuranceSection(wordDoc);
                    }

                    if (!Globals.CancelAnalysis)
                    {
                        // Add Counts and rates by specimen type and department section
                        CountsAndRatesBySpecimenTypeAndDepartmentSection(wordDoc);
                    }
                    
                    // Add Bacterial counts section
                    if (!Globals.CancelAnalysis)
                        BacterialCounts(wordDoc);

                    // Add GLASS AST Profiles section
                    if (!Globals.CancelAnalysis)
                        GLASS_AST_Profiles(wordDoc);
                    
                    // Add GLASS Susceptibility section
                    if (!Globals.CancelAnalysis)
                        GLASS_Susceptibility(wordDoc);

                    // Add Changes in Percent Susceptibility Over Time section
                    if (!Globals.CancelAnalysis)
                        ChangesInPercentSusceptibilityOverTime(wordDoc);

                    // Add BSI Events by Health Association Status section
                    if (!Globals.CancelAnalysis)
                        BSI_EventsByHealthAssociationStatus(wordDoc);

                    // Add Antibiogram by Urine and Non-Urine section
                    if (!Globals.CancelAnalysis)
                        AntibiogramUrineNonUrine(wordDoc);

                    // Add Discussion and Recommendation section
                    if (!Globals.CancelAnalysis)
                        Discussion(wordDoc);

                    // Add References section
                    if (!Globals.CancelAnalysis)
                        References(wordDoc);

                    // The table-of-contents refresh and page numbering run only after every
                    // section has completed, so they reflect the finished content.
                    if (!Globals.CancelAnalysis)
                    {
                        EPI_DQ_ReportLibrary.ReportProgress?.Invoke(true, Resources.FinalizingDocument, -1L);

                        // Make sure Table of Contents is updated
                        UpdateTableOfContents(wordDoc);

                        // Set page numbers in footer
                        AddPageNumbers(wordDoc, 1);
                    }
                }
                catch (Exception ex)
                {
                    // The flag is set before rethrowing so that finally skips saving and the open
                    // prompt. The exception then reaches the caller.
                    Globals.CancelAnalysis = true;
                    throw ex;
                }
                finally
                {
                    // Skipped when no document object was obtained, for example when creation
                    // failed before one was assigned.
                    if ((object)wordDoc is object)
                    {
                        if (!Globals.CancelAnalysis)
                        {
                            EPI_DQ_ReportLibrary.ReportProgress?.Invoke(true, Resources.CreatingOutputFile, -1L);
                            // When cancelled, the content built in memory is not saved, but the
                            // document is still disposed and Word cleaned up below.
                            wordDoc.MainDocumentPart?.Document?.Save();
                        }

                        EPI_DQ_ReportLibrary.ReportProgress?.Invoke(true, Resources.FreeingSystemResources, -1L);
                        // Disposing first closes the package, so the file is released before
                        // cleanup and before the user is asked to open it.
                        wordDoc.Dispose();
                        WordLibrary.CleanupWord();
                        // The prompt appears only in interactive runs that finished without
                        // cancellation. Batch runs never prompt.
                        if (!Globals.CancelAnalysis && !Globals.s_batchMode)
                        {
                            WordLibrary.AskOpenWordFile(wordDocumentOutputFileInfo.FirstExportFilePath + wordDocumentOutputFileInfo.FirstExportFileName);
                        }
                    }
                }
            }
            #endregion

            #region Single Word Document Subroutines

            // Add the title page to the WORD document
            protected static void MIMETIA_AddTitlePage(int sectionNumber, WordprocessingDocument wordDoc)
            {
                // Ensure document parts
                EnsureDocumentParts(wordDoc);
                
                // Add report logo
                AddImage(wordDoc, Globals.ApplicationStandardReportsMacroTemplatePath + LogoFileName, JustificationValues.Center, "", true, false);

                // Add the main title
                AddParagraph(wordDoc, String.Join("\r\n", Globals.Laboratory.LaboratoryName, "Antimicrobial Resistance (AMR) Surveillance Report"), "Title", true, JustificationValues.Center, -1, "auto");

                // Add subtitle
                AddParagraph(wordDoc, "Surveillance of antimicrobial resistance in human health in Papua New Guinea", "Subtitle", true, JustificationValues.Center, -1, "auto");
                
                // Add subtitle
                AddParagraph(wordDoc, "[Name of Provincial Health Authority]", "Subtitle", true, JustificationValues.Center, -1, "auto");
                
                // Add subtitle
                AddParagraph(wordDoc, "Papua New Guinea", "Subtitle", true, JustificationValues.Center, -1, "auto");
                
                // Add subtitle
                AddParagraph(wordDoc, "Document status: Draft", "Subtitle", true, JustificationValues.Center, -1, "auto");
                
                // Add signatory section
                AddParagraph(wordDoc, "Prepared by:", "Subtitle", true, JustificationValues.Center, -1, "auto");
                // The laboratory name and report title above are joined with CRLF into one Title
                // paragraph. The three signatory labels are separate Subtitle paragraphs with no
                // names filled in.
                AddParagraph(wordDoc, "Reviewed by:", "Subtitle", true, JustificationValues.Center, -1, "auto");
                AddParagraph(wordDoc, "Approved by:", "Subtitle", true, JustificationValues.Center, -1, "auto");
                
                // Add date
                AddParagraph(wordDoc, "Issue date: " + DateTime.Now.ToLongDateString(), "Subtitle", true, JustificationValues.Center, -1, "auto");
            }
            
            // Add the content section to the Word document
            protected static void ContentSection(WordprocessingDocument wordDoc)
            {
                // AddSection runs before the heading, so each numbered part begins in its own
                // section. The "1." prefix is plain text and must be edited by hand if sections
                // are reordered.
                AddSection(wordDoc, null, false);

                // Add heading title
                AddParagraph(wordDoc, "1. Content", "Heading1", false);
            }
            
            // Add the Executive section to the Word document
            protected static void ExecutiveSummarySection(WordprocessingDocument wordDoc)
            {
                // Only the heading is written; no summary text is generated, so this section holds
                // just its title.
                AddSection(wordDoc, null, false);

                // Add heading title
                AddParagraph(wordDoc, "2. Executive summary", "Heading1", false);
            }
            
            // Add the Abbreviation section to the Word document
            protected static void AbbreviationsSection(WordprocessingDocument wordDoc)
            {
                // Like the executive summary, this adds a heading only; no abbreviation list is
                // produced.
                AddSection(wordDoc, null, false);

                // Add heading title
                AddParagraph(wordDoc, "3. Abbreviations and acronyms", "Heading1", false);
            }
            
            // Add the Background section to the Word document
            protected static void BackgroundSection(WordprocessingDocument wordDoc)
            {
                // Fixed narrative text and a list follow. Nothing in this section depends on the
                // loaded data.
                AddSection(wordDoc, null, false);

                // Add heading title
                AddParagraph(wordDoc, "4. Background", "Heading1", false);
                
                // Add background info
                AddParagraph(wordDoc, "Antimicrobial resistance (AMR) threatens the effective prevention and treatment of an ever-increasing range of infections caused by bacteria, parasites, viruses, and fungi. It has recently been recognized as a global health security risk that threatens the achievements of modern medicine and the Sustainable Development Goals. In response to this looming crisis, the World Health Assembly in May 2015, adopted a Global Action Plan on AMR, and urged member states to develop their own national action plans. In Papua New Guinea, the National Action Plan on AMR 2019-2023 was jointly developed by the National Department of Health, National agriculture Quarantine and Inspection Authority, Department of Agriculture and Livestock, and Conservation and Environment Protection Authority and ultimately endorsed by the Government of Papua New Guinea in 2019. The plan takes One Health approach to achieving five strategic objectives, and AMR surveillance system forms the foundation of the strategic objective 3 of the plan.", "Normal", true);
                
                // Add report content outline
                AddParagraph(wordDoc, "Reports on AMR surveillance has a wide range of benefits such as:", "Normal", true);

                // Add list section
                var items = new[]
                {
                    "Monitoring the frequency of organisms and resistance pattern in different facilities and regions",
                    "Providing prospective and retrospective information on emerging public health threats",
                    "Providing rational evidence for optimization of local and national standard treatment guidelines as well as for evaluation of intervention to talking AMR",
                    "Sharing data to national level to help policymaking on resource allocation for interventions against AMR",
                    "Sharing data to global level to support and to inform the implementation of action plans at global levels."
                };
                // All five items go into one call with the flag set to true, whereas the
                // laboratory overview list passes false.
                AddList(wordDoc, items, true);
            }
            
            // Add the Overview of Laboratory section to the Word document
            protected static void OverviewOfLaboratory(WordprocessingDocument wordDoc)
            {
                // The heading embeds the configured laboratory name, so the title differs between
                // configurations.
                AddSection(wordDoc, null, false);

                // Add heading title
                AddParagraph(wordDoc, "5. Overview of " + Globals.Laboratory.LaboratoryName, "Heading1", false);

                // Item levels are carried only by leading tab characters inside the text:
                // sub-headings have none, descriptions have one and facility counts have two.
                // Bracketed parts such as bed capacity and counts are left as literal text.
                var items = new[]
                {
                    "Surveillance strategy",
                    "\t" + Globals.Laboratory.LaboratoryName + " is a [xxx]-bed capacity hospital in [xxxx] province in Papua New Guinea and one of the AMR surveillance sites in the country. Inpatients admitted in different hospital wards and outpatients seeking clinical services at the emergency department are sampled as clinically indicated, including sampling of septic patients for blood culture. Microbiology testing in " + Globals.Laboratory.LaboratoryName + " microbiology laboratory has been defined based on WHO SLIPTA LQMS guideline.",
                    "Facilities covered by " + Globals.Laboratory.LaboratoryName,
                    "\t" + Globals.Laboratory.LaboratoryName + " microbiology laboratory receives, and processes specimens collected from patients at the hospital as well as patient specimen sent from other healthcare facilities as indicated below:",
                    "\t\tProvincial hospitals: [Number]",
                    "\t\tDistrict hospitals: [Number]",
                    "\t\tHealth posts: [Number]",
                    "\t\tPrivate facilities: [Number]",
                    "Internal and external quality assurance processes",
                    "\t" + Globals.Laboratory.LaboratoryName + " laboratory performs internal quality control on media prepared for isolation of bacteria and on disc antibiotic susceptibility testing. " + Globals.Laboratory.LaboratoryName + " laboratory is also enrolled in EQA programs. Laboratory personnel competency is assessed on quarterly basis and the report reviewed by the laboratory management.",
                    "Data element submitted",
                    "\tThe data elements for analysis in this report are coded on SENAITE Laboratory Management Information System (LIMS). These include the patient medical record number, patient first and last name, date of birth, age, sex, ward name, specimen number, specimen type, collection date, date of admission, relevant clinical information, and current antibiotic treatment.",
                    "Surveillance system change since last report",
                    "\t[Any significant modification in a way that would impact the AMR surveillance site, i.e. a significant addition of patient bed, change testing guidelines, any type of major modification that may have implication on how we interpret the data]"
                };
                // The whole array is added in one call, in array order, with the flag set to
                // false.
                AddList(wordDoc, items, false);
            }
            
            // Add the Quality Assurance Section section to the Word document
            protected static void QualityAssuranceSection(WordprocessingDocument wordDoc)
            {
                // This section mixes generated and fixed content. It writes fixed text and the
                // formula, then a contamination chart and a ward table built by their helpers,
                // then two bracketed placeholders.
                AddSection(wordDoc, null, false);

                // Add heading title
                AddParagraph(wordDoc, "6. Quality assurance data for period, including blood culture contamination and adequacy of sample volumes", "Heading1", false);

                // Add introductory paragraph
                AddParagraph(wordDoc, "Patient sociodemographic and clinical information is keyed in SENAITE LIMS during specimen reception and confirmed during verification and printing of the results. Microbiology laboratory train and assess clinicians and phlebotomist on blood specimen collection, including volume, 8-10ml for adult and approximately 3-5ml for paediatrics as defined in [name of the surveillance site] microbiology laboratory specimen collection manual.  Blood culture contamination can lead to inappropriate treatment of patients, overuse of resources and a workload burden. Microbiologists are obliged to monitor and report contamination rate regularly to specimen collectors. We defined contaminant as Coagulase negative Staphylococci, Corynebacterium sp., Streptococcus viridans, and Micrococcus species.", "Normal", true);
                
                // Add contamination rate formula
                AddParagraph(wordDoc, "Contamination rate (%) = NC * 100 / TBB, where NC = Total number of blood culture bottles growing a contaminant and TBB = Total bottles collected.", "Normal", true);

                // Add contamination rate
                AddOverallContaminationRateChart(wordDoc);
                // The ward table follows the overall chart, so both contamination views sit under
                // the formula paragraph.
                AddContaminationByWardTable(wordDoc);
                
                // Add blood volume
                AddParagraph(wordDoc, "[Adult blood culture volume chart]", "Normal", true);
                // The volume charts are not generated; these two lines stay as bracketed text in
                // the output.
                AddParagraph(wordDoc, "[Pediatric blood culture volume chart]", "Normal", true);
            }
            
            // Add counts and positivity rates by specimen type and department section
            protected static void CountsAndRatesBySpecimenTypeAndDepartmentSection(WordprocessingDocument wordDoc)
            {
                // Section 7 has two independent blocks, each guarded by the same field check.
                AddSection(wordDoc, null, false);

                // Add heading title
                AddParagraph(wordDoc, "7. Total count and positivity rate of submitted patient specimens by specimen type and department", "Heading1", false);

                // Both the organism field and the numeric specimen-type field must be present.
                // When the check returns false, the category paragraph, summary pie chart and two
                // placeholders are all skipped.
                if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric }))
                {
                    AddParagraph(wordDoc, "The specimen types are grouped into eight broad categories: Blood, Genital, Respiratory, Soft tissue and body fluids, Stool, Urine, Other, and Unknown.", "Normal", true);
                    // Called before AddPieChart, which reads
                    // FilteredOutputFiles.SpecimenCategoryTotals, so the category output is
                    // prepared before the summary chart is drawn.
                    EPI_DQ_ReportLibrary.GenerateSpecimenCategoryFiles();
                    // This summary chart uses the wide graph width and carries its own caption
                    // text. The per-category charts below use the default width and share a single
                    // caption.
                    AddPieChart(wordDoc, EPI_DQ_ReportLibrary.FilteredOutputFiles.SpecimenCategoryTotals.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategorySummary.FileName, Resources.PercentageOfIsolatesBySpecimenCategory, WordReportLibrary.DefaultGraphHeight, WordReportLibrary.WideGraphWidth, 0, 1, "The figure shows the percentage of isolates stratified by specimen category.", true, true, false, 8);
                    
                    // Placeholder table
                    AddParagraph(wordDoc, "[Table for culture positivity by specimen type]", "Normal", true);
                    AddParagraph(wordDoc, "[Table for culture positivity by department]", "Normal", true);
                }
                
                // The same field check is repeated, so the most-frequent-organism paragraph, table
                // and per-category charts depend on it separately from the block above.
                if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric }))
                {
                    AddParagraph(wordDoc, "The below figures display the most frequent results by specimen category. The most common pathogens are listed below by category.", "Normal", true);
                    // The organism table is placed before the charts, so it sits between the
                    // introductory paragraph and the category charts.
                    AddTableFromFile(wordDoc, Tables.MostFrequentOrganismsPerSpecimenCategory, string.Empty, true, false, true, false, false, false);
                    
                    // Specimen category graphs and tables
                    int pieChartsAdded = 0;
                    // The counter advances only when AddPieChart returns true. The ninth argument,
                    // pieChartsAdded % 2 == 0, is therefore true for the first, third and fifth
                    // chart actually placed, and a skipped category does not shift that
                    // alternation. Example: if Blood is not placed, Urine is called with true
                    // (count 0) and Soft tissue with false (count 1). The shared caption is added
                    // only when the count ends above zero.
                    const int internalMargin = 4;
                    // Both constants are shared by all eight category calls, so every category
                    // chart gets the same inner margin and label size.
                    const int categoryLabelFontSize = 9;
                    
                    // Create and plot Blood specific values
                    if (AddPieChart(wordDoc, EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Blood.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategories.BloodOrganisms.FileName, Resources.Blood + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, internalMargin, categoryLabelFontSize, "", pieChartsAdded % 2 == 0, true, true, 5))
                        pieChartsAdded++;
                    
                    // Create and plot Urine specific values
                    if (AddPieChart(wordDoc, EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Urine.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategories.UrineOrganisms.FileName, Resources.Urine + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, internalMargin, categoryLabelFontSize, "", pieChartsAdded % 2 == 0, true, true, 5))
                        pieChartsAdded++;
                    
                    // Create and plot Soft Tissue And Body Fluids specific values
                    if (AddPieChart(wordDoc, EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.SoftTissueAndBodyFluids.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategories.SoftTissueAndBodyFluidOrganisms.FileName, Resources.SoftTissueAndBodyFluids + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, internalMargin, categoryLabelFontSize, "", pieChartsAdded % 2 == 0, true, true, 5))
                        pieChartsAdded++;

                    // Create and plot Stool specific values
                    if (AddPieChart(wordDoc, EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Stool.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategories.StoolOrganisms.FileName, Resources.Stool + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, internalMargin, categoryLabelFontSize, "", pieChartsAdded % 2 == 0, true, true, 5))
                        pieChartsAdded++;

                    // Create and plot Genital specific values
                    if (AddPieChart(wordDoc, EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Genital.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategories.GenitalOrganisms.FileName, Resources.Genital + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, internalMargin, categoryLabelFontSize, "", pieChartsAdded % 2 == 0, true, true, 5))
                        pieChartsAdded++;

                    // Create and plot Respiratory specific values
                    if (AddPieChart(wordDoc, EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Respiratory.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategories.RespiratoryOrganisms.FileName, Resources.Respiratory + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, internalMargin, categoryLabelFontSize, "", pieChartsAdded % 2 == 0, true, true, 5))
                        pieChartsAdded++;

                    // Create and plot Environmental specific values
                    if (AddPieChart(wordDoc, EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Environmental.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategories.EnvironmentalOrganisms.FileName, Resources.Environmental + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, internalMargin, categoryLabelFontSize, "", pieChartsAdded % 2 == 0, true, true, 5))
                        pieChartsAdded++;

                    // Create and plot Food specific values
                    if (AddPieChart(wordDoc, EPI_DQ_ReportLibrary.AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Food.FileName, EPI_DQ_ReportLibrary.PieCharts.SpecimenCategories.FoodOrganisms.FileName, Resources.Food + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, internalMargin, categoryLabelFontSize, "", pieChartsAdded % 2 == 0, true, true, 5))
                        pieChartsAdded++;

                    // Add figure caption
                    if (pieChartsAdded > 0)
                        AddCaption(wordDoc, "Figure", "Most common organisms by specimen category. Numbers represent the percentage of isolates.", JustificationValues.Center, 12);
                }
            }
            
            // Add Bacterial counts section
            protected static void BacterialCounts(WordprocessingDocument wordDoc)
            {
                // Section 8 reads no data; it writes only the heading and four bracketed
                // placeholders.
                AddSection(wordDoc, null, false);

                // Add heading title
                AddParagraph(wordDoc, "8. Counts of significant bacterial isolates by age group (pediatric/adult), specimen type, organism and department", "Heading1", false);
                
                // Placeholder content
                AddParagraph(wordDoc, "[Table with the following caption: Significant Urine bacterial isolates by organism, and department in adult (age > 14 years)]", "Normal", true);
                // The four placeholders split isolates into urine and non-urine, each for adults
                // and for paediatric patients, in that order.
                AddParagraph(wordDoc, "[Table with the following caption: Significant Non-Urine bacterial isolates by organism, and department in adult (age > 14 years)]", "Normal", true);
                AddParagraph(wordDoc, "[Table with the following caption: Significant Urine bacterial isolates by organism, and department in paediatric (age < 14 years)]", "Normal", true);
                AddParagraph(wordDoc, "[Table with the following caption: Significant Non-Urine bacterial isolates by organism, and department in paediatric (age < 14 years)]", "Normal", true);
            }
            
            #endregion
        }

        #endregion
    }
}
