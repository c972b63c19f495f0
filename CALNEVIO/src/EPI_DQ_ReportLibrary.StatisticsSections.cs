/*
 * Writes sections 3 (organism statistics) and 4 (antimicrobial statistics) of the report into an
 * open WordprocessingDocument, using helpers inherited from WordReportLibrary. Each section
 * reports progress, starts a new document section, then writes headings and fixed explanatory
 * text. Data-driven tables and figures are added only when MinimumFieldsPresent accepts the fields
 * they need. Before a table is inserted, the matching Generate call runs so that AddTableFromFile
 * reads output made in the same run. The humanDocument flag switches wording between patients and
 * animals. The reverseGraphPairs flag is passed to every paired image and pie chart so their
 * layout stays consistent.
 */
using AMRIE.Library;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Drawing;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO;

internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
{
    // Document Generation Methods
    private static void OrganismStatisticsSection(WordprocessingDocument wordDoc, int laboratoryCount, bool humanDocument, bool reverseGraphPairs = false)
    {
        // The null-conditional call skips progress reporting when nothing is subscribed. The -1
        // value is passed as-is with the section title.
        ReportProgress?.Invoke(true, Resources.OrganismStatistics, -1L);
        // A new section is opened before the Heading1 so the organism chapter starts its own
        // document section, as the antimicrobial chapter does.
        AddSection(wordDoc);
        AddParagraph(wordDoc, "3. " + Resources.OrganismStatistics, "Heading1");
        AddParagraph(wordDoc, "3.1 Organism frequencies", "Heading2", true);
        AddParagraph(wordDoc, "The most common use of CALNEVIO is for bacterial results.  However, CALNEVIO can be used to manage results from other pathogens.  The below table summarizes results according to organism type.", "Normal", true);
        // The organism-type table and its footnote need only the hidden OrganismType field. They
        // are skipped entirely when MinimumFieldsPresent returns false.
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Hidden.OrganismType }))
        {
            // The generate step must run before AddTableFromFile so the table is built from this
            // run's data rather than a stale or absent file.
            GenerateOrganismTypesFile();
            AddTableFromFile(wordDoc, Tables.OrganismTypes, "Distribution of results by organism type.", true);
            AddParagraph(wordDoc, "* Negative results: This category includes findings such as \"No growth\", \"No enteric pathogens found\", \"Normal flora\", and \"Mixed bacterial species present\".", "Caption", true, JustificationValues.Center);
        }

        // The by-sex and plain top-ten tables are alternatives. With both Organism and Sex
        // present, the sex breakdown is used. With Organism alone, the else-if falls back to the
        // plain table. Without Organism, neither is written.
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Origin.Sex }))
        {
            // Interaction.IIf evaluates both strings and returns object, so Conversions.ToString
            // turns the chosen wording (patient or animal) back into a string for AddParagraph.
            AddParagraph(wordDoc, Conversions.ToString(Interaction.IIf(humanDocument, "The below table displays the most frequent results and the average number of isolates per patient. For community pathogens, this average number of isolates per patient is usually low, for example less than 1.2. For hospital pathogens, the average number of isolates per patient is often much higher, especially in intensive care units.", "The below table displays the most frequent results and the average number of isolates per animal. For community pathogens, this average number of isolates per animal is usually low, for example less than 1.2. For hospital pathogens, the average number of isolates per animal is often much higher, especially in intensive care units.")), "Normal", true);
            GenerateTopTenOrganismsBySexFile();
            AddTableFromFile(wordDoc, Tables.TopTenOrganismsBySex, "The distribution of the most common organism results.", true);
        }
        else if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism }))
        {
            AddParagraph(wordDoc, Conversions.ToString(Interaction.IIf(humanDocument, "The below table displays the most frequent results and the average number of isolates per patient. For community pathogens, this average number of isolates per patient is usually low, for example less than 1.2. For hospital pathogens, the average number of isolates per patient is often much higher, especially in intensive care units.", "The below table displays the most frequent results and the average number of isolates per animal. For community pathogens, this average number of isolates per animal is usually low, for example less than 1.2. For hospital pathogens, the average number of isolates per animal is often much higher, especially in intensive care units.")), "Normal", true);
            GenerateTopTenOrganismsFile();
            AddTableFromFile(wordDoc, Tables.TopTenOrganisms, "The distribution of the most common organism results.", true);
        }

        // Both age-group images need Organism and Age. Only the second image carries the shared
        // caption, so the two are captioned as one figure.
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Origin.Age }))
        {
            // The first image of the pair gets an empty caption and true for the flag where the
            // second passes false. The second image also receives reverseGraphPairs, so the pair
            // is laid out together.
            AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.AgeGroupsForS_aureus.FileName, JustificationValues.Center, "", true);
            AddImage(wordDoc, AnalysisOutputFiles.Graphs.IsolateListingSummary.AgeGroupsForE_coli.FileName, JustificationValues.Center, "The distribution of isolates by age group.", false, reverseGraphPairs);
        }

        // The important-species alert table needs only the Organism field, so it can appear even
        // when the sex or age blocks above were skipped.
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism }))
        {
            AddParagraph(wordDoc, @"The below table summarizes CALNEVIO’s alerts for ""important species"". Such pathogens are typically of public health importance because of their potential for outbreaks. They are often included in national disease control programs.", "Normal", true);
            // The multi-laboratory flag is derived here: laboratoryCount of 2 or more gives true,
            // and 0 or 1 gives false.
            GenerateImportantSpeciesFile(laboratoryCount > 1);
            AddTableFromFile(wordDoc, Tables.ImportantSpecies, "Public health alerts - important species", true);
        }

        // The 3.2 heading is always written. The text and charts under it depend on the field
        // check that follows.
        AddParagraph(wordDoc, "3.2 Organism frequencies by specimen categories", "Heading2", true);
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.SpecimenTypeNumeric }))
        {
            AddParagraph(wordDoc, "The below figures display the most frequent results by specimen category. The most common pathogens are listed below by category.", "Normal", true);
            // The per-category organism table is read from file with no generate call in this
            // method and no caption.
            AddTableFromFile(wordDoc, Tables.MostFrequentOrganismsPerSpecimenCategory, string.Empty, true);
            // graphCount counts only charts that AddPieChart reports as added, and its parity is
            // passed on each call. For example, if the blood chart returns false, urine still sees
            // graphCount 0 and gets true, so it takes the first place in a pair instead of leaving
            // a gap.
            var graphCount = 0;
            // Every chart uses the same size and the same numeric arguments (4, 9 and 5). Only the
            // source table, output chart file and title change per specimen category.
            if (AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Blood.FileName, PieCharts.SpecimenCategories.BloodOrganisms.FileName, Resources.Blood + " (%)", DefaultGraphHeight, DefaultGraphWidth, 4, 9, "", graphCount % 2 == 0, true, true, 5, reverseGraphPairs))
                graphCount++;
            if (AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Urine.FileName, PieCharts.SpecimenCategories.UrineOrganisms.FileName, Resources.Urine + " (%)", DefaultGraphHeight, DefaultGraphWidth, 4, 9, "", graphCount % 2 == 0, true, true, 5, reverseGraphPairs))
                graphCount++;
            if (AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.SoftTissueAndBodyFluids.FileName, PieCharts.SpecimenCategories.SoftTissueAndBodyFluidOrganisms.FileName, Resources.SoftTissueAndBodyFluids + " (%)", DefaultGraphHeight, DefaultGraphWidth, 4, 9, "", graphCount % 2 == 0, true, true, 5, reverseGraphPairs))
                graphCount++;
            if (AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Stool.FileName, PieCharts.SpecimenCategories.StoolOrganisms.FileName, Resources.Stool + " (%)", DefaultGraphHeight, DefaultGraphWidth, 4, 9, "", graphCount % 2 == 0, true, true, 5, reverseGraphPairs))
                graphCount++;
            if (AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Genital.FileName, PieCharts.SpecimenCategories.GenitalOrganisms.FileName, Resources.Genital + " (%)", DefaultGraphHeight, DefaultGraphWidth, 4, 9, "", graphCount % 2 == 0, true, true, 5, reverseGraphPairs))
                graphCount++;
            if (AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Respiratory.FileName, PieCharts.SpecimenCategories.RespiratoryOrganisms.FileName, Resources.Respiratory + " (%)", DefaultGraphHeight, DefaultGraphWidth, 4, 9, "", graphCount % 2 == 0, true, true, 5, reverseGraphPairs))
                graphCount++;
            if (AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Environmental.FileName, PieCharts.SpecimenCategories.EnvironmentalOrganisms.FileName, Resources.Environmental + " (%)", DefaultGraphHeight, DefaultGraphWidth, 4, 9, "", graphCount % 2 == 0, true, true, 5, reverseGraphPairs))
                graphCount++;
            if (AddPieChart(wordDoc, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Food.FileName, PieCharts.SpecimenCategories.FoodOrganisms.FileName, Resources.Food + " (%)", DefaultGraphHeight, DefaultGraphWidth, 4, 9, "", graphCount % 2 == 0, true, true, 5, reverseGraphPairs))
                graphCount++;
            // The shared figure caption is written only if at least one pie chart was added, so an
            // empty category set leaves no orphan caption.
            if (graphCount > 0)
                AddCaption(wordDoc, "Figure", "Most common organisms by specimen category. Numbers represent the percentage of isolates.", JustificationValues.Center, reverseGraphPairs ? 10.0F : 12.0F);
        }

        // The trends heading, introduction and factor list are always written. Only the regression
        // tables depend on the Organism and SpecimenDate fields.
        AddParagraph(wordDoc, "3.3 Organism trends", "Heading2", true);
        AddParagraph(wordDoc, "It is valuable to study changes in organism isolation over time. Organism frequencies depend on several factors.", "Normal", true);
        AddParagraph(wordDoc, "The frequency of organisms seen in a microbiology laboratory may change over time for different reasons.", "Normal", true);
        // AddList receives flat strings. The tab-prefixed entries are the detail lines that follow
        // "Microbial factors" and "Non-microbial factors". Only the healthcare-services line
        // changes wording for human versus animal data.
        AddList(wordDoc, new[] { "Microbial factors", "\tLong-term changes in organism epidemiology related to organism dissemination, virulence factors, and disease prevention measures such as vaccination and improved sanitation", "\tShort-term changes suggestive of disease outbreaks. Statistical algorithms for automated outbreak detection are described in a separate section.", "Non-microbial factors", "\t" + Conversions.ToString(Interaction.IIf(humanDocument, "Healthcare services provided and patient populations", "Healthcare services provided and animal populations")), "\tSampling practices", "\tLaboratory capacity and practices for organism identification" });
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Specimen.SpecimenDate }))
        {
            AddParagraph(wordDoc, "A simple way to look for long-term changes is with simple linear regression of organism counts over time, as shown in the below table.", "Normal", true);
            // One generate call serves both trend tables below, so it must come before either
            // AddTableFromFile.
            GenerateOrganismTrendFiles();
            // The caption states that only p<0.05 results are listed and that the slope is per
            // quarter. It names patients or animals according to humanDocument.
            AddTableFromFile(wordDoc, Tables.OrganismIncreasingTrends, Conversions.ToString(Interaction.IIf(humanDocument, @"Organisms with statistically significant increases in organism frequency over time using simple linear regression. p<0.05 - The slope indicates that estimated change in the number of patients by quarter.", @"Organisms with statistically significant increases in organism frequency over time using simple linear regression. p<0.05 - The slope indicates that estimated change in the number of animals by quarter.")), true);
            AddTableFromFile(wordDoc, Tables.OrganismDecreasingTrends, Conversions.ToString(Interaction.IIf(humanDocument, @"Organisms with statistically significant decreases in organism frequency over time using simple linear regression. p<0.05 - The slope indicates that estimated change in the number of patients by quarter.", @"Organisms with statistically significant decreases in organism frequency over time using simple linear regression. p<0.05 - The slope indicates that estimated change in the number of animals by quarter.")), true);
        }
    }

    /// <summary>
    /// mdrXdrPdrFiles is not read here. It is handed unchanged to GenerateMDR_XDR_PDR_Files in
    /// section 4.3.
    /// </summary>
    private static void AntimicrobialStatisticsSection(WordprocessingDocument wordDoc, int laboratoryCount, bool humanDocument, Dictionary<string, Tuple<int, string>> mdrXdrPdrFiles)
    {
        // Progress is reported and a new section opened before the Heading1, mirroring the
        // organism section.
        ReportProgress?.Invoke(true, Resources.AntimicrobialStatistics, -1L);
        AddSection(wordDoc);
        AddParagraph(wordDoc, "4. " + Resources.AntimicrobialStatistics, "Heading1");
        // Section 4.1 is fixed text only and points to Appendix A. No table is generated in this
        // method for it.
        AddParagraph(wordDoc, "4.1 Gram-positive and Gram-negative antibiograms", "Heading2", true);
        AddParagraph(wordDoc, @"Appendix A contains the cumulative antimicrobial susceptibility test statistics for Gram-positive and Gram-negative bacteria, typically known as an ""antibiogram"". The number of isolates tested is greater than or equal to 20. The official recommendation from the CLSI M39 document and others is at least 30 isolates, but a limit of 20 is still useful, especially in a low-resource setting with smaller data volumes and for organisms of clinical importance.", "Normal", true);
        AddParagraph(wordDoc, Conversions.ToString(Interaction.IIf(humanDocument, "Policymakers must be very aware of problems in laboratory test quality and different types of bias due to patient presentation, sampling practices, and laboratory test practices. Routine microbiology laboratory data typically underestimates the incidence of microbial disease but overestimates the proportion of resistance.", "Policymakers must be very aware of problems in laboratory test quality and different types of bias due to animal presentation, sampling practices, and laboratory test practices. Routine microbiology laboratory data typically underestimates the incidence of microbial disease but overestimates the proportion of resistance.")), "Normal", true);
        AddParagraph(wordDoc, "4.2 Isolate alerts - Important resistance", "Heading2", true);
        // The important-resistance table is gated on the Organism field alone. The two
        // introductory paragraphs are written only when that table will follow.
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism }))
        {
            AddParagraph(wordDoc, @"The below table summarizes CALNEVIO’s high- and medium-priority ""important resistance"" alerts. The findings should be confirmed to ensure that there is no error in the organism identification or in the antimicrobial susceptibility test.", "Normal", true);
            AddParagraph(wordDoc, @"WHO has defined a ""Global Priority List of Antimicrobial Resistant Bacteria"". These are summarized in a separate section.", "Normal", true);
            // As with important species, true is passed only when more than one laboratory is
            // present.
            GenerateImportantResistanceFile(laboratoryCount > 1);
            AddTableFromFile(wordDoc, Tables.ImportantResistance, "Public health alerts - important resistance", true);
        }

        // The 4.3 heading, introduction and definitions list always appear. The summary table is
        // added only when Organism and Country_A are present.
        AddParagraph(wordDoc, "4.3 Multidrug resistance: ECDC definitions of MDR/XDR/PDR", "Heading2", true);
        AddParagraph(wordDoc, "In a 2012 publication, the European Centre for Disease Prevention and Control (ECDC) proposed definitions for common bacterial pathogens resistant to multiple antimicrobials.  MDR/XDR/PDR results are summarized in the below table.", "Normal", true);
        // Each list entry joins the abbreviation and its meaning with a tab, giving a two-column
        // look within one list item.
        AddList(wordDoc, new[] { string.Join("\t", "MDR", "Multidrug resistance"), string.Join("\t", "XDR", "Extensive drug resistance"), string.Join("\t", "PDR", "Pan-drug resistance") });
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.Country_A }))
        {
            // The summary file is generated from the caller's dictionary, then read back
            // immediately as Tables.MDR_XDR_PDR_Summary.
            GenerateMDR_XDR_PDR_Files(mdrXdrPdrFiles);
            AddTableFromFile(wordDoc, Tables.MDR_XDR_PDR_Summary, "MDR, XDR, PDR summary", true);
        }

        AddParagraph(wordDoc, "4.4 Multidrug resistance: Resistance profiles", "Heading2", true);
        AddParagraph(wordDoc, "One of the most valuable, but least utilized, analyses in CALNEVIO is \"resistance profiles\" for studying multidrug resistance. The study of multidrug resistance has several applications:", "Normal", true);
        AddList(wordDoc, new[] { "Phenotypic strain tracking facilitates the monitoring of distinct microbial subpopulations, greatly improving the recognition of 1) new strains; and 2) hospital and community outbreaks.  Clusters identified by phenotypic tracking could be investigated by molecular typing to confirm clonality.", "The study of cross-resistance is useful in the development of treatment guidelines, including: 1) the determination of recommended \"first-line\" and \"second-line\" treatment options; and 2) estimating the value of combination therapy on local pathogens.", "Predicting resistance mechanisms based on the results from antimicrobials within a specific antimicrobial class or subclass or related classes.", "Exploring potential errors in laboratory test practices, for example the finding of isolates of Escherichia coli susceptible to ampicillin but resistant to imipenem is unlikely, and may be due to a testing error, for example with imipenem disks that have lost their disk potency." });
        // Resistance profiles use the same Organism and Country_A check as the MDR table, so the
        // two blocks appear or are skipped together.
        if (MinimumFieldsPresent(wordDoc, new[] { CommonFields.Microbiology.Organism, CommonFields.Hidden.Country_A }))
        {
            AddParagraph(wordDoc, @"In a section on ""Antimicrobial susceptibility test practices"", a set of ""core antimicrobials"" for Staphylococcus aureus and Escherichia coli has been proposed based on the data analyzed in this report.  The below tables use these core antimicrobials to create resistance profiles.  The tables only include isolates that were tested against all core antimicrobials.", "Normal", true);
            // Each tuple holds, in order, the fully tested isolate table, the MDR/XDR/PDR profile
            // table and the ratio file to produce, for S. aureus and then E. coli.
            var sessionFilePairs = new List<Tuple<string, string, string>> { new Tuple<string, string, string>(AnalysisOutputFiles.Tables.ResistanceProfileSummary.FullyTestedIsolates.S_aureus.FileName, AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.S_aureus.FileName, FilteredOutputFiles.StaphResistanceProfilesRatio.FileName), new Tuple<string, string, string>(AnalysisOutputFiles.Tables.ResistanceProfileSummary.FullyTestedIsolates.E_coli.FileName, AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.E_coli.FileName, FilteredOutputFiles.EcoliResistanceProfilesRatio.FileName) };
            // Ratio files must exist before AddProfileDefinitionAndStatisticsTable runs, because
            // fileOptions below refers to the same StaphResistanceProfilesRatio and
            // EcoliResistanceProfilesRatio session files named as outputs here.
            GenerateResistanceProfileRatioFiles(sessionFilePairs);
            // Each option pairs a display organism name and an integer with the ratio SessionFile
            // made above. The integers 1 and 7 are passed through as given.
            var fileOptions = new List<Tuple<string, int, SessionFile>> { new Tuple<string, int, SessionFile>("Staphylococcus aureus ss. aureus", 1, FilteredOutputFiles.StaphResistanceProfilesRatio), new Tuple<string, int, SessionFile>("Escherichia coli", 7, FilteredOutputFiles.EcoliResistanceProfilesRatio) };
            AddProfileDefinitionAndStatisticsTable(wordDoc, fileOptions);
            // Keys are the same fully tested isolate files used for the ratios. Values name the
            // top-profile outputs that the two tables below read.
            var dictionary = new Dictionary<string, string> { { AnalysisOutputFiles.Tables.ResistanceProfileSummary.FullyTestedIsolates.S_aureus.FileName, FilteredOutputFiles.TopStaphResistanceProfiles.FileName }, { AnalysisOutputFiles.Tables.ResistanceProfileSummary.FullyTestedIsolates.E_coli.FileName, FilteredOutputFiles.TopEcoliResistanceProfiles.FileName } };
            // Top-profile files are generated from the dictionary before either table is inserted,
            // and the S. aureus table is written before the E. coli table.
            GenerateTopResistanceProfileFiles(dictionary);
            AddTableFromFile(wordDoc, Tables.TopStaphResistanceProfiles, "Multi-drug resistance profiles for Staphylococcus aureus", true);
            AddTableFromFile(wordDoc, Tables.TopEcoliResistanceProfiles, "Multi-drug resistance profiles for Escherichia coli", true);
        }
    }
}
