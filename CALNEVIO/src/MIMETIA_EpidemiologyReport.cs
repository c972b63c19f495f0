/*
 * Builds the antimicrobial resistance surveillance report as a Word document, either from an
 * unattended command-line run or from a call that passes the export file details directly.
 * GenerateReportBatchMode reads the configuration, output and data file paths from the arguments,
 * loads the configuration and passes everything to GenerateEpidemiologyReport. It then judges
 * success only by whether the output file now exists. GenerateEpidemiologyWordDocument creates the
 * document, sets its default font and appends each numbered section in a fixed order. Every step
 * checks the shared Globals.CancelAnalysis flag, so one step that sets it stops all later sections
 * and prevents the save.
 */
using DocumentFormat.OpenXml.Wordprocessing;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        public partial class MIMETIA_EpidemiologyReport
        {
            /// <summary>
            /// Expects at least four arguments: index 2 is the configuration file, index 3 the
            /// output file, and index 4 onward the data files. Indexes 2 and 3 are read without a
            /// length check, so a shorter array throws IndexOutOfRangeException. Quotes are
            /// stripped from every argument before it is used.
            /// </summary>
            public static void GenerateReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError = true)
            {
                string strConfigPath = DatabaseHelper.NullSafeString(commandLineArguments[2]).Replace("\"", string.Empty);

                // The configuration is accepted either as an existing absolute path or as a name
                // relative to the application configuration folder. If neither exists, the method
                // returns without producing a report, setting an exit code or closing the
                // application.
                if ((Path.IsPathRooted(strConfigPath) && File.Exists(strConfigPath)) || File.Exists(Globals.s_applicationConfigPath + strConfigPath))
                {
                    // Only the bare file name is stored, so any directory in an absolute argument
                    // is dropped at this point.
                    if (Path.IsPathRooted(strConfigPath)) Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(strConfigPath));
                    else Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + strConfigPath));

                    // If the configuration cannot be read, nothing further happens, and the
                    // application is neither closed nor given an exit code.
                    if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                    {
                        string strExportFileName = DatabaseHelper.NullSafeString(commandLineArguments[3]).Replace("\"", string.Empty);
                        // Relative output names are joined to the current output folder by plain
                        // string concatenation. The result is only a valid path if that folder
                        // string ends with a directory separator.
                        if (!Path.IsPathRooted(strExportFileName)) strExportFileName = Globals.s_applicationOutputPathCurrent + strExportFileName;

                        List<string> lstDataFilePaths = new List<string>();
                        // Every argument after the output file is a data file. For example, with
                        // arguments "a b cfg.txt out.docx d1.txt d2.txt", the list gets d1.txt and
                        // d2.txt, each resolved against the data folder when relative. With
                        // exactly four arguments, the list stays empty.
                        for (int i = 4; i <= commandLineArguments.Count() - 1; i++)
                        {
                            string strFilePath = DatabaseHelper.NullSafeString(commandLineArguments[i]).Replace("\"", string.Empty);
                            if (!Path.IsPathRooted(strFilePath)) strFilePath = Globals.s_applicationDataPathCurrent + strFilePath;

                            lstDataFilePaths.Add(strFilePath);
                        }

                        // The array starts with one null element, and this list copies it, so the
                        // data file entries begin at index 1 of the array passed on.
                        FileNameInfo[] fileNamesInfo = new FileNameInfo[1];
                        List<FileNameInfo> lstFileNameInfo = new List<FileNameInfo>();
                        lstFileNameInfo.AddRange(fileNamesInfo);
                        lstFileNameInfo.AddRange(lstDataFilePaths.Select(f => new FileNameInfo(f)));

                        fileNamesInfo = lstFileNameInfo.ToArray();
                        // The output path is split so that FirstExportFilePath keeps a trailing
                        // separator. Concatenating it with FirstExportFileName, as the prompt at
                        // the end of document generation does, rebuilds the full path. For
                        // example, C:\Out\r.docx becomes "C:\Out\" and "r.docx".
                        var exportFiles = new AnalysisExportFiles
                        {
                            OutputFileFormat = DataFileFormats.Word,
                            NumExportFiles = 1,
                            FirstExportFilePath = Path.GetDirectoryName(strExportFileName) + Path.DirectorySeparatorChar,
                            FirstExportFileName = Path.GetFileName(strExportFileName)
                        };
                        // Success is not taken from this call. It is judged afterward only by
                        // whether the expected output file exists on disk.
                        GenerateEpidemiologyReport(exportFiles, fileNamesInfo, Globals.ApplicationStandardReportsMacroTemplatePath, ReportFileName);

                        // When terminateSystemOnError is false, the method returns after
                        // generation whatever the outcome, leaving the exit code and application
                        // state to the caller.
                        if (terminateSystemOnError)
                        {
                            // A missing output file is treated as failure. The exit code is set to
                            // 1 before the application closes with the conversion error message,
                            // while success closes with an empty message.
                            if (File.Exists(strExportFileName)) CALNEVIO_Main.CloseApplication(string.Empty);
                            else
                            {
                                Globals.s_batchModeExitCode = 1;
                                CALNEVIO_Main.CloseApplication(TorroTec_Resources.Resources.ThereWasAnErrorDuringTheConversion);
                            }
                        }
                    }
                }
            }

            /// <summary>
            /// Writes the whole report into the file described by wordDocumentOutputFileInfo. The
            /// finally block always disposes the document and cleans up Word, even when a section
            /// throws. Saving and the offer to open the file happen only if no step has set
            /// Globals.CancelAnalysis.
            /// </summary>
            private static void GenerateEpidemiologyWordDocument(AnalysisExportFiles wordDocumentOutputFileInfo)
            {
                ReportProgress?.Invoke(true, TorroTec_Resources.Resources.CreatingTheDocumentTemplate, -1);
                DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc = null;

                try
                {
                    string strPlaceholderFile = AnalysisOutputFiles.Tables.Placeholder.FileName;

                    // Because of short-circuiting, CreateDocument is not called when no compatible
                    // Word is available. Either failure sets the cancel flag and skips every
                    // section below.
                    if (!WordLibrary.CompatibleMicrosoftWordAvailable || !WordLibrary.CreateDocument(ref wordDoc, wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName)) Globals.CancelAnalysis = true;
                    else
                    {
                        // Ensure document parts are initialized
                        EnsureDocumentParts(wordDoc);

                        // Set font default for document
                        RunPropertiesBaseStyle styleDef = wordDoc.MainDocumentPart.StyleDefinitionsPart?.Styles?.DocDefaults?.RunPropertiesDefault?.RunPropertiesBaseStyle;
                        // The null-conditional chain yields null if the styles part, doc defaults
                        // or base run properties are missing. In that case the font settings are
                        // skipped and the document keeps its template defaults.
                        if (styleDef != null)
                        {
                            styleDef.RunFonts = new RunFonts
                            {
                                Ascii = Globals.s_analysisReportsFont.TheFontName,
                                HighAnsi = Globals.s_analysisReportsFont.TheFontName,
                                ComplexScript = Globals.s_analysisReportsFont.TheFontName
                            };
                            // Open XML font sizes are in half-points, so the point size is doubled
                            // and rounded. For example, 11 pt becomes "22", and 10.5 pt becomes
                            // "21". The same value is used for complex-script text.
                            string fontSize = Math.Round(Globals.s_analysisReportsFont.TheFontSize * 2).ToString();
                            styleDef.FontSize = new FontSize() { Val = fontSize };
                            styleDef.FontSizeComplexScript = new FontSizeComplexScript() { Val = fontSize };
                        }

                        var intLaboratoryCounter = GetLaboratoryCount();

                        // The sections are appended in this order, which is their order in the
                        // document. The section numbers are written literally into each heading,
                        // so reordering or inserting a section means renumbering the heading texts
                        // by hand.
                        if (!Globals.CancelAnalysis) MIMETIA_AddTitlePage(1, wordDoc);

                        // Table of Contents
                        if (!Globals.CancelAnalysis) WordReportLibrary.AddTableOfContents(2, wordDoc);

                        if (!Globals.CancelAnalysis) ContentSection(wordDoc);

                        // Executive summary
                        if (!Globals.CancelAnalysis) ExecutiveSummarySection(wordDoc);

                        // Abbreviations and acronyms
                        if (!Globals.CancelAnalysis) AbbreviationsSection(wordDoc);

                        // Background
                        if (!Globals.CancelAnalysis) BackgroundSection(wordDoc);

                        // Overview of MIMETIA
                        if (!Globals.CancelAnalysis) OverviewOfLaboratory(wordDoc);

                        // Quality assurance
                        if (!Globals.CancelAnalysis) QualityAssuranceSection(wordDoc);

                        // Total count and positivity rate of submitted patient specimens by specimen type and department
                        if (!Globals.CancelAnalysis) CountsAndRatesBySpecimenTypeAndDepartmentSection(wordDoc);

                        // Counts of significant bacterial isolates by age group (pediatric/adult), specimen type, organism and department
                        if (!Globals.CancelAnalysis) BacterialCounts(wordDoc);

                        // GLASS: AST profiles
                        if (!Globals.CancelAnalysis) GLASS_AST_Profiles(wordDoc);
                        // GLASS: Susceptibility
                        if (!Globals.CancelAnalysis) GLASS_Susceptibility(wordDoc);

                        // Changes in percent susceptibility over time
                        if (!Globals.CancelAnalysis) ChangesInPercentSusceptibilityOverTime(wordDoc);

                        // Blood Stream Infections (BSI) by health-care association status
                        if (!Globals.CancelAnalysis) BSI_EventsByHealthAssociationStatus(wordDoc);

                        // Antibiogram table: Percent resistance of isolates from urinary and non-urinary sites
                        if (!Globals.CancelAnalysis) AntibiogramUrineNonUrine(wordDoc);

                        // Discussion
                        if (!Globals.CancelAnalysis) Discussion(wordDoc);

                        // References
                        if (!Globals.CancelAnalysis) References(wordDoc);

                        // Update Table of Contents
                        if (!Globals.CancelAnalysis)
                        {
                            // The table of contents is refreshed only after every heading has been
                            // added, so it can list all of them. Page numbers are added as the
                            // last step.
                            ReportProgress?.Invoke(true, TorroTec_Resources.Resources.FinalizingDocument, -1);
                            WordReportLibrary.UpdateTableOfContents(wordDoc);

                            WordReportLibrary.AddPageNumbers(wordDoc);
                        }
                    }

                }
                catch (Exception ex)
                {
                    // The cancel flag is set before rethrowing. The finally block then skips
                    // saving the partly built document and does not offer to open it, but still
                    // disposes it and cleans up Word.
                    Globals.CancelAnalysis = true;
                    throw ex;
                }
                finally
                {
                    // A null wordDoc means creation never produced a document, so there is nothing
                    // to save or release.
                    if (wordDoc != null)
                    {
                        if (!Globals.CancelAnalysis)
                        {
                            ReportProgress?.Invoke(true, TorroTec_Resources.Resources.CreatingOutputFile, -1);
                            wordDoc.MainDocumentPart?.Document?.Save();
                        }

                        ReportProgress?.Invoke(true, TorroTec_Resources.Resources.FreeingSystemResources, -1);
                        wordDoc.Dispose();
                        WordLibrary.CleanupWord();

                        // The offer to open the result appears only in interactive runs, never in
                        // batch mode, and only after a save that was not cancelled.
                        if (!Globals.CancelAnalysis && !Globals.s_batchMode) WordLibrary.AskOpenWordFile(wordDocumentOutputFileInfo.FirstExportFilePath + wordDocumentOutputFileInfo.FirstExportFileName);
                    }
                }
            }

            /// <summary>
            /// Writes the cover page as a column of centred paragraphs under the logo. The
            /// bracketed and empty "by:" lines are left for people to fill in by hand.
            /// </summary>
            protected static void MIMETIA_AddTitlePage(int sectionNumber, DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                // Calling this again here means the title page does not depend on the caller
                // having prepared the document parts first.
                EnsureDocumentParts(wordDoc);

                // Logo and Title
                WordReportLibrary.AddImage(wordDoc, Globals.ApplicationStandardReportsMacroTemplatePath + LogoFileName, JustificationValues.Center);
                WordReportLibrary.AddParagraph(wordDoc, $"{Globals.Laboratory.LaboratoryName}\r\nAntimicrobial Resistance (AMR) Surveillance Report", "Title", true, JustificationValues.Center);
                WordReportLibrary.AddParagraph(wordDoc, "Surveillance of antimicrobial resistance in human health in Papua New Guinea", "Subtitle", true, JustificationValues.Center);
                WordReportLibrary.AddParagraph(wordDoc, "[Name of Provincial Health Authority]", "Subtitle", true, JustificationValues.Center);
                WordReportLibrary.AddParagraph(wordDoc, "Papua New Guinea", "Subtitle", true, JustificationValues.Center);
                WordReportLibrary.AddParagraph(wordDoc, "Document status: Draft", "Subtitle", true, JustificationValues.Center);
                WordReportLibrary.AddParagraph(wordDoc, "Prepared by:", "Subtitle", true, JustificationValues.Center);
                WordReportLibrary.AddParagraph(wordDoc, "Reviewed by:", "Subtitle", true, JustificationValues.Center);
                WordReportLibrary.AddParagraph(wordDoc, "Approved by:", "Subtitle", true, JustificationValues.Center);
                // The issue date is the date the report is generated, formatted as a long date in
                // the current culture.
                WordReportLibrary.AddParagraph(wordDoc, "Issue date: " + DateTime.Now.ToLongDateString(), "Subtitle", true, JustificationValues.Center);
            }

            /// <summary>
            /// Like the other numbered sections, this method starts a new document section and then
            /// adds a Heading1 paragraph. Sections 1 to 3 have headings but no body text.
            /// </summary>
            protected static void ContentSection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                WordReportLibrary.AddSection(wordDoc);
                WordReportLibrary.AddParagraph(wordDoc, "1. Content", "Heading1", false);
            }

            protected static void ExecutiveSummarySection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                WordReportLibrary.AddSection(wordDoc);
                WordReportLibrary.AddParagraph(wordDoc, "2. Executive summary", "Heading1", false);
            }

            protected static void AbbreviationsSection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                WordReportLibrary.AddSection(wordDoc);
                WordReportLibrary.AddParagraph(wordDoc, "3. Abbreviations and acronyms", "Heading1", false);
            }

            protected static void BackgroundSection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                WordReportLibrary.AddSection(wordDoc);
                WordReportLibrary.AddParagraph(wordDoc, "4. Background", "Heading1", false);

                // Fixed narrative text. Only the laboratory-specific sections insert the
                // configured laboratory name.
                WordReportLibrary.AddParagraph(wordDoc, "Antimicrobial resistance (AMR) threatens the effective prevention and treatment of an ever-increasing range of infections caused by bacteria, parasites, viruses, and fungi. It has recently been recognized as a global health security risk that threatens the achievements of modern medicine and the Sustainable Development Goals. In response to this looming crisis, the World Health Assembly in May 2015, adopted a Global Action Plan on AMR, and urged member states to develop their own national action plans. In Papua New Guinea, the National Action Plan on AMR 2019-2023 was jointly developed by the National Department of Health, National agriculture Quarantine and Inspection Authority, Department of Agriculture and Livestock, and Conservation and Environment Protection Authority and ultimately endorsed by the Government of Papua New Guinea in 2019. The plan takes One Health approach to achieving five strategic objectives, and AMR surveillance system forms the foundation of the strategic objective 3 of the plan.");
                WordReportLibrary.AddParagraph(wordDoc, "Reports on AMR surveillance has a wide range of benefits such as:");
                // Each string becomes one list item, in the order given.
                WordReportLibrary.AddList(wordDoc, new string[]
                {
                    "Monitoring the frequency of organisms and resistance pattern in different facilities and regions",
                    "Providing prospective and retrospective information on emerging public health threats",
                    "Providing rational evidence for optimization of local and national standard treatment guidelines as well as for evaluation of intervention to talking AMR",
                    "Sharing data to national level to help policymaking on resource allocation for interventions against AMR",
                    "Sharing data to global level to support and to inform the implementation of action plans at global levels."
                });
            }

            protected static void OverviewOfLaboratory(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                WordReportLibrary.AddSection(wordDoc);
                WordReportLibrary.AddParagraph(wordDoc, $"5. Overview of {Globals.Laboratory.LaboratoryName}", "Heading1", false);

                // This list is called with false as its extra argument, unlike the background
                // list. Entries with leading tab characters are body text or sub-items under the
                // topic entries that have no tab, and two tabs mark the facility count lines.
                // Bracketed text is left for manual completion.
                WordReportLibrary.AddList(wordDoc, new string[]
                {
                    "Surveillance strategy",
                    "\t" + $"{Globals.Laboratory.LaboratoryName} is a [xxx]-bed capacity hospital in [xxxx] province in Papua New Guinea and one of the AMR surveillance sites in the country. Inpatients admitted in different hospital wards and outpatients seeking clinical services at the emergency department are sampled as clinically indicated, including sampling of septic patients for blood culture. Microbiology testing in {Globals.Laboratory.LaboratoryName} microbiology laboratory has been defined based on WHO SLIPTA LQMS guideline.",
                    "Facilities covered by " + Globals.Laboratory.LaboratoryName,
                    "\t" + $"{Globals.Laboratory.LaboratoryName} microbiology laboratory receives, and processes specimens collected from patients at the hospital as well as patient specimen sent from other healthcare facilities as indicated below:",
                    "\t\tProvincial hospitals: [Number]",
                    "\t\tDistrict hospitals: [Number]",
                    "\t\tHealth posts: [Number]",
                    "\t\tPrivate facilities: [Number]",
                    "Internal and external quality assurance processes",
                    "\t" + $"{Globals.Laboratory.LaboratoryName} laboratory performs internal quality control on media prepared for isolation of bacteria and on disc antibiotic susceptibility testing. {Globals.Laboratory.LaboratoryName} laboratory is also enrolled in EQA programs. Laboratory personnel competency is assessed on quarterly basis and the report reviewed by the laboratory management.",
                    "Data element submitted",
                    "\tThe data elements for analysis in this report are coded on SENAITE Laboratory Management Information System (LIMS). These include the patient medical record number, patient first and last name, date of birth, age, sex, ward name, specimen number, specimen type, collection date, date of admission, relevant clinical information, and current antibiotic treatment.",
                    "Surveillance system change since last report",
                    "\t" + "[Any significant modification in a way that would impact the AMR surveillance site, i.e. a significant addition of patient bed, change testing guidelines, any type of major modification that may have implication on how we interpret the data]"
                }, false);
            }

            /// <summary>
            /// Combines fixed explanatory text with the overall contamination rate chart, the
            /// contamination-by-ward table and two bracketed placeholders for the volume charts, in
            /// that order.
            /// </summary>
            protected static void QualityAssuranceSection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                WordReportLibrary.AddSection(wordDoc);
                WordReportLibrary.AddParagraph(wordDoc, "6. Quality assurance data for period, including blood culture contamination and adequacy of sample volumes", "Heading1", false);

                // Patient sociodemographic and clinical information is keyed in SENAITE LIMS during specimen reception and confirmed during
                // verification and printing of the results.
                // Microbiology laboratory train and assess clinicians and phlebotomist on blood specimen collection, including volume, 8-10ml for adult
                // and approximately 3-5ml for paediatrics as defined in [name of the surveillance site] microbiology laboratory specimen collection
                // manual.
                // Blood culture contamination can lead to inappropriate treatment of patients, overuse of resources and a workload burden.
                // Microbiologists are obliged to monitor and report contamination rate regularly to specimen collectors. We defined contaminant
                // as Coagulase negative Staphylococci, Corynebacterium sp., Streptococcus viridans, and Micrococcus species.
                // Formula to calculate blood culture contamination rate (%) = NC X100/TBB.
                // Where NC: Total number of blood culture bottles growing a contaminant
                // TBB: Total bottles collected

                WordReportLibrary.AddParagraph(wordDoc, "Patient sociodemographic and clinical information is keyed in SENAITE LIMS during specimen reception and confirmed during verification and printing of the results. Microbiology laboratory train and assess clinicians and phlebotomist on blood specimen collection, including volume, 8-10ml for adult and approximately 3-5ml for paediatrics as defined in [name of the surveillance site] microbiology laboratory specimen collection manual.  Blood culture contamination can lead to inappropriate treatment of patients, overuse of resources and a workload burden. Microbiologists are obliged to monitor and report contamination rate regularly to specimen collectors. We defined contaminant as Coagulase negative Staphylococci, Corynebacterium sp., Streptococcus viridans, and Micrococcus species.");
                // A worked example: 12 contaminated bottles out of 400 collected gives 12 * 100 /
                // 400 = 3%.
                WordReportLibrary.AddParagraph(wordDoc, @"Contamination rate (%) = NC * 100 / TBB, where NC = Total number of blood culture bottles growing a contaminant and TBB = Total bottles collected.");

                AddOverallContaminationRateChart(wordDoc);

                AddContaminationByWardTable(wordDoc);

                WordReportLibrary.AddParagraph(wordDoc, "[Adult blood culture volume chart]");
                WordReportLibrary.AddParagraph(wordDoc, "[Pediatric blood culture volume chart]");
            }

            protected static void CountsAndRatesBySpecimenTypeAndDepartmentSection(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                WordReportLibrary.AddSection(wordDoc);
                WordReportLibrary.AddParagraph(wordDoc, "7. Total count and positivity rate of submitted patient specimens by specimen type and department", "Heading1", false);

                // The whole block, including the heading text for the specimen categories, is
                // skipped unless both the organism field and the numeric specimen type field are
                // present in the data.
                if (WordReportLibrary.MinimumFieldsPresent(wordDoc, new string[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric }))
                {
                    WordReportLibrary.AddParagraph(wordDoc, "The specimen types are grouped into eight broad categories: Blood, Genital, Respiratory, Soft tissue and body fluids, Stool, Urine, Other, and Unknown.");

                    // Runs before the pie chart, which takes its data from
                    // FilteredOutputFiles.SpecimenCategoryTotals.
                    GenerateSpecimenCategoryFiles();
                    WordReportLibrary.AddPieChart(wordDoc, FilteredOutputFiles.SpecimenCategoryTotals.FileName, PieCharts.SpecimenCategorySummary.FileName, TorroTec_Resources.Resources.PercentageOfIsolatesBySpecimenCategory, WordReportLibrary.DefaultGraphHeight, WordReportLibrary.WideGraphWidth, 0, 1, $"The figure shows the percentage of isolates stratified by specimen category.", true, true, false, 8);

                    WordReportLibrary.AddParagraph(wordDoc, "[Table for culture positivity by specimen type]");
                    WordReportLibrary.AddParagraph(wordDoc, "[Table for culture positivity by department]");
                }

                // This repeats the same field check, so the organism-by-category block depends on
                // the same two fields as the block above.
                if (WordReportLibrary.MinimumFieldsPresent(wordDoc, new string[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric }))
                {
                    WordReportLibrary.AddParagraph(wordDoc, "The below figures display the most frequent results by specimen category. The most common pathogens are listed below by category.");

                    WordReportLibrary.AddTableFromFile(wordDoc, Tables.MostFrequentOrganismsPerSpecimenCategory, string.Empty, true, false, true, false, false, false);

                    // Counts only the charts that were actually added. A chart whose AddPieChart
                    // call returns false does not advance the count.
                    int intPositiveFigures = 0;

                    // The last argument alternates with each chart actually added. The first added
                    // chart gets true, the second false, the third true, and so on, so a skipped
                    // category does not break the alternation.
                    if (WordReportLibrary.AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Blood.FileName, PieCharts.SpecimenCategories.BloodOrganisms.FileName, TorroTec_Resources.Resources.Blood + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, 4, 9, string.Empty, (intPositiveFigures % 2) == 0)) intPositiveFigures++;
                    if (WordReportLibrary.AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Urine.FileName, PieCharts.SpecimenCategories.UrineOrganisms.FileName, TorroTec_Resources.Resources.Urine + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, 4, 9, string.Empty, (intPositiveFigures % 2) == 0)) intPositiveFigures++;
                    if (WordReportLibrary.AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.SoftTissueAndBodyFluids.FileName, PieCharts.SpecimenCategories.SoftTissueAndBodyFluidOrganisms.FileName, TorroTec_Resources.Resources.SoftTissueAndBodyFluids + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, 4, 9, string.Empty, (intPositiveFigures % 2) == 0)) intPositiveFigures++;
                    if (WordReportLibrary.AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Stool.FileName, PieCharts.SpecimenCategories.StoolOrganisms.FileName, TorroTec_Resources.Resources.Stool + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, 4, 9, string.Empty, (intPositiveFigures % 2) == 0)) intPositiveFigures++;
                    if (WordReportLibrary.AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Genital.FileName, PieCharts.SpecimenCategories.GenitalOrganisms.FileName, TorroTec_Resources.Resources.Genital + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, 4, 9, string.Empty, (intPositiveFigures % 2) == 0)) intPositiveFigures++;
                    if (WordReportLibrary.AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Respiratory.FileName, PieCharts.SpecimenCategories.RespiratoryOrganisms.FileName, TorroTec_Resources.Resources.Respiratory + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, 4, 9, string.Empty, (intPositiveFigures % 2) == 0)) intPositiveFigures++;
                    if (WordReportLibrary.AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Environmental.FileName, PieCharts.SpecimenCategories.EnvironmentalOrganisms.FileName, TorroTec_Resources.Resources.Environmental + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, 4, 9, string.Empty, (intPositiveFigures % 2) == 0)) intPositiveFigures++;
                    if (WordReportLibrary.AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Food.FileName, PieCharts.SpecimenCategories.FoodOrganisms.FileName, TorroTec_Resources.Resources.Food + " (%)", WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, 4, 9, string.Empty, (intPositiveFigures % 2) == 0)) intPositiveFigures++;

                    // The shared caption is added once after the last chart, and only if at least
                    // one chart was added. With no charts, no empty figure caption is left behind.
                    if (intPositiveFigures > 0) WordReportLibrary.AddCaption(wordDoc, "Figure", "Most common organisms by specimen category. Numbers represent the percentage of isolates.");
                }
            }

            /// <summary>
            /// Adds only the heading and four bracketed placeholders. Each placeholder gives the
            /// caption of a table to be inserted by hand, split by urine or non-urine specimens and
            /// by adult or paediatric age group.
            /// </summary>
            protected static void BacterialCounts(DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordDoc)
            {
                WordReportLibrary.AddSection(wordDoc);
                WordReportLibrary.AddParagraph(wordDoc, "8. Counts of significant bacterial isolates by age group (pediatric/adult), specimen type, organism and department", "Heading1", false);

                WordReportLibrary.AddParagraph(wordDoc, "[Table with the following caption: Significant Urine bacterial isolates by organism, and department in adult (age > 14 years)]");
                WordReportLibrary.AddParagraph(wordDoc, "[Table with the following caption: Significant Non-Urine bacterial isolates by organism, and department in adult (age > 14 years)]");
                WordReportLibrary.AddParagraph(wordDoc, "[Table with the following caption: Significant Urine bacterial isolates by organism, and department in paediatric (age < 14 years)]");
                WordReportLibrary.AddParagraph(wordDoc, "[Table with the following caption: Significant Non-Urine bacterial isolates by organism, and department in paediatric (age < 14 years)]");
            }
        }
    }
}
