/*
 * Adds the global health reporting, cluster detection and antibiogram sections to an open Word
 * document, and turns comma-delimited analysis output in the temporary files folder into summary
 * strings and top-ten location files. Each section method starts a new document section and writes
 * its headings and captions. It adds tables or images only when MinimumFieldsPresent confirms the
 * fields those tables need. The humanDocument flag only switches the wording between patients and
 * animals. Generator calls such as GenerateGLASS_Tables and GenerateAntibiogramFiles run before
 * the AddTableFromFile calls that read their output. The helper methods parse a header line and
 * then data rows, and pick values by fixed column index.
 */
using DocumentFormat.OpenXml.Packaging;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        // Note: Some analyses (such as unusual organisms) are analysis-type agnostic, while others (such as third generation cephalosporin resistance) are specific to one type of analysis (in a single dataset there cannot be both human and animal susceptibility results)
        private static void ReportingToWHO_UN_Section(WordprocessingDocument wordDoc, bool humanDocument)
        {
            // Progress is raised before any document work, and the null-conditional call does
            // nothing when no handler is attached.
            ReportProgress?.Invoke(true, Resources.ReportingToTheWHOandUN);
            // A new section is started so this heading and its content follow the previous report
            // section instead of continuing it.
            AddSection(wordDoc);
            AddParagraph(wordDoc, "5. " + Resources.ReportingToTheWHOandUN, "Heading1");
            AddParagraph(wordDoc, "5.1 WHO Global Priority List of Antibiotic-Resistant Bacteria", "Heading2", true);

            // Only the Organism field is needed for the priority pathogen table; without it the
            // table is left out, but the 5.1 heading above is still written.
            if (MinimumFieldsPresent(wordDoc, [CommonFields.Microbiology.Organism]) == true) 
                AddWHO_GlobalPriorityPathogensTable(wordDoc);

            AddParagraph(wordDoc, "5.2 WHO GLASS results", "Heading2", true);

            AddParagraph(wordDoc, "The WHO Global Antimicrobial Resistance Surveillance System (GLASS) collects annual data on specific antimicrobials from eight pathogens from four specimen types. Two of the GLASS statistics have been selected as indicators for the United Nations Sustainable Development Goals.", "Normal", true);

            // The GLASS pathogen table has no field check, so it is added for every dataset.
            AddWHO_GLASS_PathogensTable(wordDoc);

            // The patient or animal statistics need the hidden numeric specimen type as well as
            // Organism, because the GLASS tables are broken down by specimen type.
            if (MinimumFieldsPresent(wordDoc, [CommonFields.Microbiology.Organism, 
                                              CommonFields.Hidden.SpecimenTypeNumeric]) == true) 
            {
                AddParagraph(wordDoc, (humanDocument == true ? "The below tables present the statistics for the number of patients with the samples, organisms, and antibiotics requested by the WHO GLASS protocol." : "The below tables present the statistics for the number of animals with the samples, organisms, and antibiotics requested by the WHO GLASS protocol."), "Normal", true);

                // GenerateGLASS_Tables must run before the three AddTableFromFile calls below,
                // which read the tables it prepares.
                GenerateGLASS_Tables();

                // totalRow: true is passed for all three GLASS tables, the same as the other
                // summary tables in this section.
                AddTableFromFile(wordDoc, GLASS_Tables.GLASS_SpecimenSummary, caption: (humanDocument == true ? "The number of patients with the specimen types requested by WHO GLASS." : "The number of animals with the specimen types requested by WHO GLASS."));
                AddTableFromFile(wordDoc, GLASS_Tables.GLASS_SpecimenPathogenSummary, caption: (humanDocument == true ? "The number of patients with the specimen types and organisms requested by WHO GLASS." : "The number of animals with the specimen types and organisms requested by WHO GLASS."));
                AddTableFromFile(wordDoc, GLASS_Tables.GLASS_RIS_Summary, caption: (humanDocument == true ? "The number of patients and antimicrobial statistics for the specimen types, organisms, and antimicrobials requested by WHO GLASS." : "The number of animals and antimicrobial statistics for the specimen types, organisms, and antimicrobials requested by WHO GLASS."));
            }

            AddParagraph(wordDoc, "5.3 United Nations Sustainable Development Goals", "Heading2", true);

            AddParagraph(wordDoc, "The United Nations has selected two of the above metrics as indicators for the United Nations Sustainable Developments Goals.", "Normal", true);

            AddParagraph(wordDoc, (humanDocument == true ? "SDG 3.d.2: Percentage of bloodstream infection due to methicillin-resistant Staphylococcus aureus (MRSA) and Escherichia coli resistant to 3rd-generation cephalosporin (e.g., ESBL- E. coli) among patients seeking care and whose blood sample is taken and tested." : "SDG 3.d.2: Percentage of bloodstream infection due to methicillin-resistant Staphylococcus aureus (MRSA) and Escherichia coli resistant to 3rd-generation cephalosporin (e.g., ESBL- E. coli) among animals seeking care and whose blood sample is taken and tested."), "Normal", true);

            // One list entry is collected for each SDG indicator, in a fixed order: oxacillin,
            // cefoxitin, then the three E. coli cephalosporins.
            var sections = new List<string>();

            string MRSA_Oxacillin;
            // Each indicator value is the whole content of its filtered output file, trimmed. When
            // the file does not exist, the entry shows Resources.NotApplicable instead. The SDG
            // list is written even when the field check above failed, and in that case the file
            // checks give the fallback text.
            if (File.Exists(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_sau_OXA.FileName) == true)
                MRSA_Oxacillin = File.ReadAllText(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_sau_OXA.FileName).Trim();
            else
                MRSA_Oxacillin = Resources.NotApplicable;
            sections.Add("% Methicillin-resistant Staphylococcus aureus in blood (Oxacillin): " + MRSA_Oxacillin);

            string MRSA_Cefoxitin;
            if (File.Exists(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_sau_FOX.FileName) == true)
                MRSA_Cefoxitin = File.ReadAllText(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_sau_FOX.FileName).Trim();
            else
                MRSA_Cefoxitin = Resources.NotApplicable;
            sections.Add("% Methicillin-resistant Staphylococcus aureus in blood (Cefoxitin): " + MRSA_Cefoxitin);

            string ESBL_Cefotaxime;
            if (File.Exists(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_eco_Cefotaxime.FileName) == true)
                ESBL_Cefotaxime = File.ReadAllText(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_eco_Cefotaxime.FileName).Trim();
            else
                ESBL_Cefotaxime = Resources.NotApplicable;
            sections.Add("% Third-generation cephalosporin-resistance Escherichia coli in blood (Cefotaxime): " + ESBL_Cefotaxime);

            string ESBL_Ceftazidime;
            if (File.Exists(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_eco_Ceftazidime.FileName) == true)
                ESBL_Ceftazidime = File.ReadAllText(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_eco_Ceftazidime.FileName).Trim();
            else
                ESBL_Ceftazidime = Resources.NotApplicable;
            sections.Add("% Third-generation cephalosporin-resistance Escherichia coli in blood (Ceftazidime): " + ESBL_Ceftazidime);

            string ESBL_Ceftriaxone;
            if (File.Exists(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_eco_Ceftriaxone.FileName) == true)
                ESBL_Ceftriaxone = File.ReadAllText(Globals.TemporaryFilesPath + GLASS_FilteredOutputFiles.RIS_eco_Ceftriaxone.FileName).Trim();
            else
                ESBL_Ceftriaxone = Resources.NotApplicable;
            sections.Add("% Third-generation cephalosporin-resistance Escherichia coli in blood (Ceftriaxone): " + ESBL_Ceftriaxone);

            // The collected strings are spread into an array so that all five indicators appear as
            // one list in the document.
            AddList(wordDoc, [.. sections]);
        }

        /// <summary>
        /// Builds the per-organism resistance-profile entries in the form ClusterDetectionSection
        /// loops over. Each entry pairs a translated organism name with its analysis table,
        /// filtered output file, graph file pattern and table formatting. The list order, S. aureus
        /// then E. coli, sets the order of the tables and graphs in the document.
        /// </summary>
        private static List<TableAndGraphInfo> GenerateStandardClusterResProByOrganismOptions()
        {
            return [
                new(DynamicTranslator.Organism("Staphylococcus aureus"),
                    AnalysisOutputFiles.Tables.ClusterAlerts.ResistanceProfiles_S_aureus, 
                    FilteredOutputFiles.ClusterAlertsResProStaph,
                    AnalysisOutputFiles.Graphs.ClusterAlerts.ResistanceProfilesS_AureusPattern,
                    false,
                    Tables.ClusterAlertsResistanceProfilesStaph),

    	        new(DynamicTranslator.Organism("Escherichia coli"),
                    AnalysisOutputFiles.Tables.ClusterAlerts.ResistanceProfiles_E_coli, 
                    FilteredOutputFiles.ClusterAlertsResProEcoli,
                    AnalysisOutputFiles.Graphs.ClusterAlerts.ResistanceProfilesE_ColiPattern,
                    false,
                    Tables.ClusterAlertsResistanceProfilesEcoli)];
        }


        /// <summary>
        /// documentSectionDisplayNumber is the prefix for all three headings. For example, 6 gives
        /// "6. " plus the cluster heading, then "6.1 " and "6.2 ". reverseGraphPairs is passed to
        /// every AddAllMatchingImages call.
        /// </summary>
        private static void ClusterDetectionSection(WordprocessingDocument wordDoc, bool humanDocument, int documentSectionDisplayNumber, string byOrganismSectionTitle, TableAndGraphInfo tableInfoByOrganism, List<TableAndGraphInfo> tableInfoForResProByOrganism, bool reverseGraphPairs = false)
        {
            ReportProgress?.Invoke(true, Resources.ClusterDetection);

            AddSection(wordDoc);
            AddParagraph(wordDoc, documentSectionDisplayNumber + ". " + Resources.ClusterDetection, "Heading1");

            AddParagraph(wordDoc, "It is possible to find statistically significant \"case clusters\" from routine microbiology laboratory data using mathematical algorithms, such as those offered by the free SaTScan software, SaTScan.org. The most valuable use of these approaches is to find possible community and hospital infectious disease outbreaks. However, the data analyst must keep in mind that there are both \"outbreak\" and \"pseudo-outbreak\" explanations for statistically significant case clusters.", "Normal", true);

            // The second list includes a human or animal wording choice, while the other items are
            // the same for both document types.
            AddList(wordDoc, ["True infectious disease outbreak",
                                (humanDocument == true ? "Changes in patient identification and sampling practices" : "Changes in animal identification and sampling practices"),
                                "Changes in laboratory testing practices",
                                "Contamination rates of clinical samples",
                                "Deficiencies in laboratory reagents leading to incorrect results",
                                "Variable availability of laboratory reagents leading to variability capabilities",
                                "Variable completeness and practices for data entry"
                    ], true);

            AddParagraph(wordDoc, "Ultimately, these algorithms cannot make the definitive ascertainment that certain findings represent a true disease outbreak. Rather, the goal is to use laboratory data to identify statistical findings that merit further investigation and possible response by infection control staff for possible hospital breakpoints and public health authorities for possible community outbreaks.", "Normal", true);

            AddParagraph(wordDoc, "One must also keep in mind that statistical algorithms applied to microbiology laboratory data may not be able to find all outbreaks.", "Normal", true);

            AddList(wordDoc, [(humanDocument == true ? "Many patients involved in an outbreak do not have diagnostic samples taken because they are asymptomatic or have mild symptoms or because there is limited capacity and resources to support sample collection and laboratory testing." : "Many animals involved in an outbreak do not have diagnostic samples taken because they are asymptomatic or have mild symptoms or because there is limited capacity and resources to support sample collection and laboratory testing."),
                            (humanDocument == true ? "Small patient numbers and slowly developing clusters may be indistinguishable for baseline random variation." : "Small animal numbers and slowly developing clusters may be indistinguishable for baseline random variation."),
                            "The cluster detection algorithm model and algorithm parameters may be poorly optimized for detecting certain types of cluster curves."
                    ], true);

            // The 6.1-style heading is written whether or not the fields below are present, so the
            // section always keeps its numbering.
            AddParagraph(wordDoc, documentSectionDisplayNumber + ".1 " + byOrganismSectionTitle, "Heading2", true);

            // Cluster Alerts By Organism
            if (MinimumFieldsPresent(wordDoc, [CommonFields.Hidden.Laboratory,
                                                    CommonFields.Microbiology.Organism,
                                                    CommonFields.Specimen.SpecimenDate]) == true)
            {
                AddParagraph(wordDoc, "Using \"Organism\" as the cluster detection variable, the below figures display a number of statistically significant case clusters.", "Normal", true);

                // ProcessClusterAlertsTableAndGraphs runs before the table and images are added.
                // Its returned value is shown in the image caption as the p threshold.
                var pValue = ProcessClusterAlertsTableAndGraphs(tableInfoByOrganism);

                AddTableFromFile(wordDoc, tableInfoByOrganism.TableFormattingInfo, "Cluster detection by species", true);
                // Every image in the temporary files folder that matches the entry's pattern is
                // added under a single caption, so several cluster graphs can appear for one
                // table.
                AddAllMatchingImages(wordDoc, Globals.TemporaryFilesPath, tableInfoByOrganism.ImagePattern, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center, caption: (humanDocument == true ? $"Statistically significant case clusters detected by organism identification (p <= {pValue}). The monthly count of patients is presented, and the statistically significant time period detected by SaTScan is indicated in red." : $"Statistically significant case clusters detected by organism identification (p <= {pValue}). The monthly count of animals is presented, and the statistically significant time period detected by SaTScan is indicated in red."), reversePairs: reverseGraphPairs);
            }

            // Cluster Alerts By Resistance Profile
            AddParagraph(wordDoc, documentSectionDisplayNumber + ".2 Cluster detection by resistance profile", "Heading2", true);

            // Any() is checked first, so an empty list skips the field check and the whole
            // resistance-profile block; only the .2 heading is written.
            if (tableInfoForResProByOrganism.Any() == true && MinimumFieldsPresent(wordDoc, [CommonFields.Hidden.Laboratory,
                                                                                                    CommonFields.Microbiology.Organism,
                                                                                                    CommonFields.Specimen.SpecimenDate]) == true)
            {
                AddParagraph(wordDoc, "The above examples illustrate an approach to cluster detection using the \"organism\" name. This can be further extended to include cluster detection by geographic location, by hospital ward, by resistance profile, and also be combinations of variables, such as \"location + resistance profile\".  For example, the figure below displays statistically significant clusters of phenotypic subpopulations defined by the multidrug resistance profile. Each letter represents a particular antimicrobial.", "Normal", true);

                // Each organism entry gets its own table, images and p value, and these are added
                // in list order.
                foreach (var tableAndGraphInfo in tableInfoForResProByOrganism)
                {
                    var pValue = ProcessClusterAlertsTableAndGraphs(tableAndGraphInfo);

                    AddTableFromFile(wordDoc, tableAndGraphInfo.TableFormattingInfo, $"Cluster detection by resistance profile: {tableAndGraphInfo.TranslatedOrganismName}", true);
                    AddAllMatchingImages(wordDoc, Globals.TemporaryFilesPath, tableAndGraphInfo.ImagePattern, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center, caption: (humanDocument == true ? $"Statistically significant case clusters detected by resistance profile: {tableAndGraphInfo.TranslatedOrganismName} (p <= {pValue}). The weekly count of patients is presented, and the statistically significant time period detected by SaTScan is indicated in red." : $"Statistically significant case clusters detected by resistance profile: {tableAndGraphInfo.TranslatedOrganismName} (p <= {pValue}). The weekly count of animals is presented, and the statistically significant time period detected by SaTScan is indicated in red."), reversePairs: reverseGraphPairs);
                }
            }
        }

        /// <summary>
        /// sectionTitle is used both as the progress message and as the Heading1 text, so callers
        /// can change the appendix label in one place.
        /// </summary>
        private static void AntibiogramSection(WordprocessingDocument wordDoc, bool humanDocument, string sectionTitle = "Appendix A. Antibiograms")
        {
            ReportProgress?.Invoke(true, sectionTitle);

            // This section is set to landscape orientation, while the other sections use the
            // AddSection default.
            AddSection(wordDoc, DocumentFormat.OpenXml.Wordprocessing.PageOrientationValues.Landscape);
            AddParagraph(wordDoc, sectionTitle, "Heading1");

            // Antibiograms
            if (MinimumFieldsPresent(wordDoc, [CommonFields.Microbiology.Organism]) == true)
            {
                // GenerateAntibiogramFiles runs before the four AddTableFromFile calls, which read
                // the antibiogram and legend tables it prepares.
                GenerateAntibiogramFiles();

                // The antibiogram tables turn off column info and the total row and pass widthAuto
                // and reduce9pt. Their legends use the positional caption and flag arguments
                // instead.
                AddTableFromFile(wordDoc, Tables.GramPositiveAntibiogram, caption: (humanDocument == true ? $"Gram-positive antibiogram. %Susceptible, first isolate per patient" : $"Gram-positive antibiogram. %Susceptible, first isolate per animal"));
                AddTableFromFile(wordDoc, Tables.GramPositiveAntibiogramLegend, "Gram-positive antibiotics.", true, true, false);

                AddTableFromFile(wordDoc, Tables.GramNegativeAntibiogram, caption: (humanDocument == true ? $"Gram-negative antibiogram. %Susceptible, first isolate per patient" : $"Gram-negative antibiogram. %Susceptible, first isolate per animal"));
                AddTableFromFile(wordDoc, Tables.GramNegativeAntibiogramLegend, "Gram-negative antibiotics.", true, true, false);
            }
        }

        /// <summary>
        /// Reads the sex summary table and sets only the two percentage strings. When the file is
        /// missing, both ref arguments keep the values the caller passed in. Column 3 holds the sex
        /// code and column 10 the percentage. For example, a row with "m" in column 3 and "52.3" in
        /// column 10 sets malePercentage to "52.3%".
        /// </summary>
        private static void GenerateMaleAndFemalePercentagesAndMedianAges(ref string malePercentage, ref string femalePercentage)
        {
            string fileName = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.Sex.FileName;
            if (File.Exists(fileName))
            {
                string[] columnNames = [];
                var lines = new List<string[]>();
                using (var reader = new StreamReader(fileName))
                {
                    int lineCount = 0;
                    // The first line is parsed into columnNames as the header, so only the lines
                    // after it are collected as data rows.
                    Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref columnNames, 0, false);
                    while (!reader.EndOfStream)
                    {
                        string[] row = [];
                        Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref row, 0, false);
                        lines.Add(row);
                    }
                }


                // Only the first row whose sex code is exactly lowercase "m" is used. A missing
                // row or an empty percentage gives "0%" rather than leaving the caller's value.
                var maleRow = lines.FirstOrDefault(r => r[3] == "m");
                if (maleRow != null && (string.IsNullOrEmpty(maleRow[10]) == false))
                    malePercentage = maleRow[10] + "%";
                else
                    malePercentage = "0%";

                var femaleRow = lines.FirstOrDefault(r => r[3] == "f");
                if (femaleRow != null && (string.IsNullOrEmpty(femaleRow[10]) == false))
                    femalePercentage = femaleRow[10] + "%";
                else
                    femalePercentage = "0%";
            }
        }

        /// <summary>
        /// Each sex has its own age-group file, and the female value is computed first. Either
        /// result is Resources.NoResultsFound when its file is absent.
        /// </summary>
        private static void GenerateMedianAges(ref string maleMedianAge, ref string femaleMedianAge)
        {
            string fileName = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.SexAndAgeGroupFemale.FileName;
            femaleMedianAge = CalculateMedianAge(fileName);

            string fileName2 = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.SexAndAgeGroupMale.FileName;
            maleMedianAge = CalculateMedianAge(fileName2);
        }

        /// <summary>
        /// Finds the age group that contains the middle count, not a numeric median. It keeps rows
        /// whose column 3 is a key of AgeGroups.SortMap and sums the counts in column 11. It then
        /// walks the groups in AgeGroups.SortOrder and returns the first group where the running
        /// total reaches half of that sum.
        /// </summary>
        private static string CalculateMedianAge(string fileName)
        {
            if (File.Exists(fileName))
            {
                string[] columnNames = [];
                var lines = new List<string[]>();
                using (var reader = new StreamReader(fileName))
                {
                    int lineCount = 0;
                    Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref columnNames, 0, false);
                    while (!reader.EndOfStream)
                    {
                        string[] row = [];
                        Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref row, 0, false);
                        lines.Add(row);
                    }
                }

                // Rows whose column 3 is not a known age group key are left out of both the total
                // and the walk. valuesInRange is a lazy query over the list, so it is evaluated
                // again for the Sum and for the OrderBy.
                var valuesInRange = lines.Where(r => AgeGroups.SortMap.Keys.Contains(r[3]));
                long totalCount = valuesInRange.Select(r => long.Parse(r[11])).Sum();
                // halfSum uses integer division. For counts 3, 4 and 5 the total is 12 and halfSum
                // is 6, so the running totals are 3 and then 7, and the second group is returned.
                // With a total of 1, halfSum is 0 and the first group is returned.
                long halfSum = totalCount / 2;
                var byAgeGroup = valuesInRange.OrderBy(r => AgeGroups.SortOrder(r[3]));

                long runningSum = 0;
                foreach (var row in byAgeGroup)
                {
                    runningSum += long.Parse(row[11]);
                    // When all counts are zero, the first group in sort order is returned because
                    // 0 >= 0. The NoResultsFound fallback is reached only when the file is absent
                    // or no row has a known age group.
                    if (runningSum >= halfSum)
                        return row[3];
                }
            }

            return Resources.NoResultsFound;
        }

        /// <summary>
        /// Writes a trimmed copy of the location summary that keeps five fixed columns and only the
        /// ten rows with the highest values in column 9. Nothing is written when the source file is
        /// absent.
        /// </summary>
        private static void GenerateTopTenLocationsFile()
        {
            string fileName = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.Location.FileName;
            if (File.Exists(fileName))
            {
                string[] columnNames = [];
                var lines = new List<string[]>();
                using (var reader = new StreamReader(fileName))
                {
                    int lineCount = 0;
                    Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref columnNames, 0, false);
                    while (!reader.EndOfStream)
                    {
                        string[] row = [];
                        Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref row, 0, false);
                        lines.Add(row);
                    }
                }

                var columnsToKeep = new List<string>();
                // The same index array is used for the header and for every row, so each output
                // column always lines up with its header.
                int[] priorityIndexes = [4, 9, 10, 11, 13]; // Include - Count, Count.Good, %Good. 
                foreach (int index in priorityIndexes)
                    columnsToKeep.Add(columnNames[index]);

                // The output file is opened with a using declaration, so it is flushed and closed
                // when the method's if block ends.
                using var topSexWriter = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.TopTenLocations.FileName);
                topSexWriter.WriteLine(((IEnumerable<string>)columnsToKeep).ToLine(Conversions.ToString(','), false, "\"\""));
                var partialLine = new List<string>();
                // Column 9 is parsed as an int for sorting, highest first. OrderByDescending is
                // stable, so rows with equal values keep their file order. A file with fewer than
                // ten data rows writes all of them.
                foreach (var row in lines.OrderByDescending(r => int.Parse(r[9])).Take(10))
                {
                    foreach (int index in priorityIndexes)
                        partialLine.Add(row[index]);

                    topSexWriter.WriteLine(((IEnumerable<string>)partialLine).ToLine(Conversions.ToString(','), false, "\"\""));

                    // One partialLine buffer is reused for every row, so it must be cleared after
                    // each write, or the next line would repeat the earlier row's fields.
                    partialLine.Clear();
                }
            }
        }

        /// <summary>
        /// Works like GenerateTopTenLocationsFile on the location-by-sex summary, but adds the sex
        /// columns after the five fixed ones. The same descending sort on column 9 and the ten-row
        /// limit decide which rows are written.
        /// </summary>
        private static void GenerateTopTenLocationsBySexFile()
        {
            string fileName = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.LocationBySex.FileName;
            if (File.Exists(fileName))
            {
                string[] columnNames = [];
                var lines = new List<string[]>();
                using (var reader = new StreamReader(fileName))
                {
                    int lineCount = 0;
                    Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref columnNames, 0, false);
                    while (!reader.EndOfStream)
                    {
                        string[] row = [];
                        Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref row, 0, false);
                        lines.Add(row);
                    }
                }
                int[] priorityIndexes = [4, 9, 10, 11, 13]; // Include - Count, Count.Good, %Good. 

                var columnsToKeep = new List<string>();
                foreach (int index in priorityIndexes)
                    columnsToKeep.Add(columnNames[index]);

                var usedIndexes = new List<int>();
                // TranslateSexColumnNames is given the header, the starting index 14, and the two
                // lists it can fill. Each row then writes the priority indexes followed by
                // usedIndexes, so the header and the rows stay aligned only if each index it adds
                // to usedIndexes has a matching name in columnsToKeep.
                TranslateSexColumnNames(columnNames, 14, usedIndexes, columnsToKeep);

                using var topSexWriter = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.TopTenLocationsBySex.FileName);
                topSexWriter.WriteLine(((IEnumerable<string>)columnsToKeep).ToLine(Conversions.ToString(','), false, "\"\""));
                var partialLine = new List<string>();
                foreach (var row in lines.OrderByDescending(r => int.Parse(r[9])).Take(10))
                {
                    // Concat keeps the fixed columns first and the sex columns after them, in the
                    // same order used to build the header.
                    foreach (int index in priorityIndexes.Concat(usedIndexes) )
                        partialLine.Add(row[index]);

                    topSexWriter.WriteLine(((IEnumerable<string>)partialLine).ToLine(Conversions.ToString(','), false, "\"\""));

                    partialLine.Clear();
                }
            }
        }

    }
}
