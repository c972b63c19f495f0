/*
 * Declares the fixed names of the text and PNG files the report library works with, grouped by
 * report section, and pairs some of them with table layout data. AnalysisOutputFiles holds the
 * analysis tables and graphs. FilteredOutputFiles holds a second set of text files, Tables wraps
 * most of those in TableInfo values, and PieCharts holds chart images. Every entry is a static
 * property set by its initializer, which runs once per class no later than first use, and nothing
 * here reassigns the private setters. Reading any Tables entry first initializes
 * FilteredOutputFiles, whose properties supply the files.
 */
#region Using directives

using System;
using System.Data.SQLite;
using System.Windows.Forms;
using TorroTec;
using static System.Windows.Forms.VisualStyles.VisualStyleElement;

#endregion

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        protected partial class AnalysisOutputFiles
        {
            public partial class Tables
            {
                public partial class IsolateListingSummary
                {
                    //1.1 Laboratory by specimen year
                    public static SessionFile LaboratoryBySpecimenYear { get; private set; } = new SessionFile("Isolate listing summary - Laboratory by specimen year.txt");
                    //1.2 Organism
                    public static SessionFile Organism { get; private set; } = new SessionFile("Isolate listing summary - Organism.txt");

                    //1.3.2 Organism by sex
                    public static SessionFile OrganismBySex { get; private set; } = new SessionFile("Isolate listing summary - Organism by sex.txt");
                    //1.4 Sex
                    public static SessionFile Sex { get; private set; } = new SessionFile("Isolate listing summary - Sex.txt");

                    //1.4.1 Sex and age group - female
                    public static SessionFile SexAndAgeGroupFemale { get; private set; } = new SessionFile("Isolate listing summary - Sex and age group - female.txt");
                    //1.4.2 Sex and age group - male
                    public static SessionFile SexAndAgeGroupMale { get; private set; } = new SessionFile("Isolate listing summary - Sex and age group - male.txt");

                    //1.6 Location
                    public static SessionFile Location { get; private set; } = new SessionFile("Isolate listing summary - Location.txt");
                    //1.6.2 Location type
                    public static SessionFile LocationType { get; private set; } = new SessionFile("Isolate listing summary - Location type.txt");
                    //1.7 Location by sex
                    public static SessionFile LocationBySex { get; private set; } = new SessionFile("Isolate listing summary - Location by sex.txt");
                    //1.7.2 Location type by sex
                    public static SessionFile LocationTypeBySex { get; private set; } = new SessionFile("Isolate listing summary - Location type by sex.txt");

                    //1.8.1 Organism type
                    public static SessionFile OrganismType { get; private set; } = new SessionFile("Isolate listing summary - Organism type.txt");
                    //1.8.2 Organism type by sex
                    public static SessionFile OrganismTypeBySex { get; private set; } = new SessionFile("Isolate listing summary - Organism type by sex.txt");

                    //1.9 Organism by specimen date quarter
                    public static SessionFile OrganismByQuarter { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen date quarter.txt");

                    //1.10.1 Specimen type by sex
                    public static SessionFile SpecimenTypesBySex { get; private set; } = new SessionFile("Isolate listing summary - Specimen type by sex.txt");

                    //1.5 Specimen category
                    public class SpecimenCategories
                    {
                        //1.5.1 Urine
                        public static SessionFile Urine { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Urine.txt");
                        //1.5.2 Respiratory
                        public static SessionFile Respiratory { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Respiratory.txt");
                        //1.5.3 Stool
                        public static SessionFile Stool { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Stool.txt");
                        //1.5.4 Soft tissue
                        public static SessionFile SoftTissueAndBodyFluids { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Soft tissue.txt");

                        //1.5.5 Blood
                        public static SessionFile Blood { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Blood.txt");
                        //1.5.6 Genital
                        public static SessionFile Genital { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Genital.txt");
                        //1.5.7 Environmental
                        public static SessionFile Environmental { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Environmental.txt");
                        //1.5.8 Food
                        public static SessionFile Food { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Food.txt");
                        //1.5.9 Other
                        public static SessionFile Other { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Other.txt");
                        /// <summary>
                        /// Repeats the nine categories of the enclosing class for female isolates.
                        /// Each file name is the parent's name with ' - Female' inserted before the
                        /// extension, so Female.Urine and SpecimenCategories.Urine are distinct
                        /// files and must be reached through their full class path.
                        /// </summary>
                        public class Female
                        {
                            //1.5.1 Urine
                            public static SessionFile Urine { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Urine - Female.txt");
                            //1.5.2 Respiratory
                            public static SessionFile Respiratory { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Respiratory - Female.txt");
                            //1.5.3 Stool
                            public static SessionFile Stool { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Stool - Female.txt");
                            //1.5.4 Soft tissue
                            public static SessionFile SoftTissueAndBodyFluids { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Soft tissue - Female.txt");

                            //1.5.5 Blood
                            public static SessionFile Blood { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Blood - Female.txt");
                            //1.5.6 Genital
                            public static SessionFile Genital { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Genital - Female.txt");
                            //1.5.7 Environmental
                            public static SessionFile Environmental { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Environmental - Female.txt");
                            //1.5.8 Food
                            public static SessionFile Food { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Food - Female.txt");
                            //1.5.9 Other
                            public static SessionFile Other { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Other - Female.txt");
                        }
                        /// <summary>
                        /// Mirrors Female for male isolates, with ' - Male' before the extension.
                        /// Adding a category means adding a property to this class, to Female and
                        /// to their parent if each sex is to have its own file.
                        /// </summary>
                        public class Male
                        {
                            //1.5.1 Urine
                            public static SessionFile Urine { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Urine - Male.txt");
                            //1.5.2 Respiratory
                            public static SessionFile Respiratory { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Respiratory - Male.txt");
                            //1.5.3 Stool
                            public static SessionFile Stool { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Stool - Male.txt");
                            //1.5.4 Soft tissue
                            public static SessionFile SoftTissueAndBodyFluids { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Soft tissue - Male.txt");

                            //1.5.5 Blood
                            public static SessionFile Blood { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Blood - Male.txt");
                            //1.5.6 Genital
                            public static SessionFile Genital { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Genital - Male.txt");
                            //1.5.7 Environmental
                            public static SessionFile Environmental { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Environmental - Male.txt");
                            //1.5.8 Food
                            public static SessionFile Food { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Food - Male.txt");
                            //1.5.9 Other
                            public static SessionFile Other { get; private set; } = new SessionFile("Isolate listing summary - Organism by specimen category - Other - Male.txt");
                        }
                    }
                }

                /// <summary>
                /// Holds two alert tables for section 2. FilteredOutputFiles below declares
                /// properties with the same names, ImportantSpecies and ImportantResistance, but
                /// different file names, so the class prefix alone decides which file is meant.
                /// </summary>
                public class IsolateAlertSummary
                {
                    //2.1 Important species
                    public static SessionFile ImportantSpecies { get; private set; } = new SessionFile("Isolate alert summary - Important species.txt");
                    //2.2 Important resistance
                    public static SessionFile ImportantResistance { get; private set; } = new SessionFile("Isolate alert summary - Important resistance.txt");
                }

                /// <summary>
                /// Both file names start with a literal '%' character. These are plain string
                /// literals, not interpolated strings, so the character is kept exactly as written.
                /// </summary>
                public class PercentSusceptible
                {
                    //3.2.1 Gram positive
                    public static SessionFile GramPositive { get; private set; } = new SessionFile("%Susceptible - Gram positive.txt");
                    //3.2.2 Gram negative
                    public static SessionFile GramNegative { get; private set; } = new SessionFile("%Susceptible - Gram negative.txt");
                }

                /// <summary>
                /// Groups the section 3.3 resistance profile tables by kind. Each nested class
                /// holds one file per organism, and within a class the organism is told apart only
                /// by the short code after the last hyphen in the file name.
                /// </summary>
                public class ResistanceProfileSummary
                {
                    //3.3.1 MDR XDR PDR
                    public class MDR_XDR_PDR
                    {
                        /// <summary>
                        /// The suffix sau is also used as a property name in RIS, so the same
                        /// organism appears as S_aureus here and as sau there.
                        /// </summary>
                        public static SessionFile S_aureus { get; private set; } = new SessionFile("Resistance profiles summary - MDR-XDR-PDR - sau.txt");
                        public static SessionFile E_coli { get; private set; } = new SessionFile("Resistance profiles summary - MDR-XDR-PDR - eco.txt");
                        /// <summary>
                        /// efa and efm differ by a single letter of the code, with E_faecalis
                        /// mapped to efa and E_faecium to efm. Swapping the two strings would swap
                        /// which organism's table each property names.
                        /// </summary>
                        public static SessionFile E_faecalis { get; private set; } = new SessionFile("Resistance profiles summary - MDR-XDR-PDR - efa.txt");
                        public static SessionFile E_faecium { get; private set; } = new SessionFile("Resistance profiles summary - MDR-XDR-PDR - efm.txt");
                        public static SessionFile K_pneumoniae { get; private set; } = new SessionFile("Resistance profiles summary - MDR-XDR-PDR - kpn.txt");
                        public static SessionFile P_aeruginosa { get; private set; } = new SessionFile("Resistance profiles summary - MDR-XDR-PDR - pae.txt");
                        /// <summary>
                        /// A hyphen cannot appear in a C# identifier, so the file code AC- is
                        /// exposed here under the name Acinetobacter and in RIS as AC_, while the
                        /// file name keeps the hyphen.
                        /// </summary>
                        public static SessionFile Acinetobacter { get; private set; } = new SessionFile("Resistance profiles summary - MDR-XDR-PDR - AC-.txt");
                    }
                    //3.3.2 Fully tested isolates
                    public class FullyTestedIsolates
                    {
                        /// <summary>
                        /// Only two organisms have a fully tested isolates file, against seven in
                        /// MDR_XDR_PDR, so code that walks both classes cannot assume they have
                        /// matching members.
                        /// </summary>
                        public static SessionFile S_aureus { get; private set; } = new SessionFile("Resistance profiles summary - Fully tested isolates - sau.txt");
                        /// <summary>
                        /// Built like S_aureus above: the section text is followed by the organism
                        /// code eco.
                        /// </summary>
                        public static SessionFile E_coli { get; private set; } = new SessionFile("Resistance profiles summary - Fully tested isolates - eco.txt");
                    }
                }                

                //4.4 RIS shown in display
                public partial class RIS
                {
                    /// <summary>
                    /// RIS names each property by the same code that ends its file name. For
                    /// example, sau names the file ending in '- sau.txt'.
                    /// </summary>
                    public static SessionFile sau { get; private set; } = new SessionFile("RIS - priority organisms - sau.txt");
                    public static SessionFile eco { get; private set; } = new SessionFile("RIS - priority organisms - eco.txt");
                    public static SessionFile efm { get; private set; } = new SessionFile("RIS - priority organisms - efm.txt");
                    public static SessionFile spn { get; private set; } = new SessionFile("RIS - priority organisms - spn.txt");
                    /// <summary>
                    /// kpn also appears in MDR_XDR_PDR as K_pneumoniae. Both files end in '-
                    /// kpn.txt', but their leading section text differs, so the names never
                    /// collide.
                    /// </summary>
                    public static SessionFile kpn { get; private set; } = new SessionFile("RIS - priority organisms - kpn.txt");
                    /// <summary>
                    /// AC_ stands in for the hyphen of the file code AC- because identifiers cannot
                    /// contain hyphens. The file name itself keeps the hyphen.
                    /// </summary>
                    public static SessionFile AC_ { get; private set; } = new SessionFile("RIS - priority organisms - AC-.txt");
                    public static SessionFile pae { get; private set; } = new SessionFile("RIS - priority organisms - pae.txt");
                    public static SessionFile hpy { get; private set; } = new SessionFile("RIS - priority organisms - hpy.txt");
                    /// <summary>
                    /// The codes keep their case as written: upper case for CAM, SHI, SAL and AC_,
                    /// lower case for the rest. C# names are case-sensitive, so references must
                    /// match exactly.
                    /// </summary>
                    public static SessionFile CAM { get; private set; } = new SessionFile("RIS - priority organisms - CAM.txt");
                    public static SessionFile ngo { get; private set; } = new SessionFile("RIS - priority organisms - ngo.txt");
                    public static SessionFile hin { get; private set; } = new SessionFile("RIS - priority organisms - hin.txt");
                    public static SessionFile SHI { get; private set; } = new SessionFile("RIS - priority organisms - SHI.txt");
                    /// <summary>
                    /// RIS lists thirteen organism files. efa has an MDR-XDR-PDR file above but no
                    /// entry in this class.
                    /// </summary>
                    public static SessionFile SAL { get; private set; } = new SessionFile("RIS - priority organisms - SAL.txt");
                }

                //5.2 Cluster alerts
                public class ClusterAlerts
                {
                    //Cluster alerts list
                    public static SessionFile ByOrganism { get; private set; } = new SessionFile("Cluster alerts by organism.txt");
                    /// <summary>
                    /// These two file names join 'profiles' and the organism code with a bare
                    /// hyphen rather than the ' - ' separator used elsewhere. Any code that builds
                    /// or looks for these names must match the literal character for character.
                    /// </summary>
                    public static SessionFile ResistanceProfiles_S_aureus { get; private set; } = new SessionFile("Cluster alerts resistance profiles-sau.txt");
                    /// <summary>
                    /// Uses the same naming form as the S. aureus entry, with eco as the organism
                    /// code.
                    /// </summary>
                    public static SessionFile ResistanceProfiles_E_coli { get; private set; } = new SessionFile("Cluster alerts resistance profiles-eco.txt");
                }
            }

            /// <summary>
            /// Holds the image counterparts of the table files, all with a .png extension. Its
            /// nested IsolateListingSummary and ClusterAlerts share names with classes under Tables
            /// but hold different members, so always qualify them with Graphs or Tables.
            /// </summary>
            public class Graphs
            {
                /// <summary>
                /// The two sex and age group graphs have the same base names as the matching text
                /// tables in Tables.IsolateListingSummary and differ only in extension. Renaming
                /// one base name without the other breaks that pairing.
                /// </summary>
                public class IsolateListingSummary
                {
                    //1.4.1 Sex and age group - female
                    public static SessionFile SexAndAgeGroup_FemaleGraph { get; private set; } = new SessionFile("Isolate listing summary - Sex and age group - female.png");
                    //1.4.2 Sex and age group - male
                    public static SessionFile SexAndAgeGroup_MaleGraph { get; private set; } = new SessionFile("Isolate listing summary - Sex and age group - male.png");

                    //1.8.2 Country by specimen month
                    public static SessionFile CountryBySpecimenMonthGraph { get; private set; } = new SessionFile("Isolate listing summary - Country by specimen month.png");

                    //1.12 Age groups for Staphylococcus aureus and Escherichia coli/Urine isolates

                    //1.12.1 Staphylococcus aureus
                    public static SessionFile AgeGroupsForS_aureus { get; private set; } = new SessionFile("Isolate listing summary - Age groups for Staphylococcus aureus.png");
                    //1.12.2 Escherichia coli
                    public static SessionFile AgeGroupsForE_coli { get; private set; } = new SessionFile("Isolate listing summary - Age groups for Escherichia coli.png");
                    //1.12.3 Urine - Female
                    public static SessionFile AgeGroupsForUrineFemale { get; private set; } = new SessionFile("Isolate listing summary - Age groups for urine isolates - Female.png");
                    //1.12.2 Urine - Male
                    public static SessionFile AgeGroupsForUrineMale { get; private set; } = new SessionFile("Isolate listing summary - Age groups for urine isolates - Male.png");
                }
                /// <summary>
                /// Unlike every other entry in this file, these are plain strings rather than
                /// SessionFile values. Each begins with Globals.SessionKey and an underscore and
                /// has a '*' in place of the varying end of the name, so each one stands for a set
                /// of file names rather than a single file.
                /// </summary>
                public class ClusterAlerts
                {
                    //5.2 Cluster alerts
                    public static string ByOrganismPattern { get; private set; } = $"{Globals.SessionKey}_Cluster alerts by organism - *.png";
                    /// <summary>
                    /// The interpolation reads Globals.SessionKey only once, when this class's
                    /// static initializers run, so a later change to the key is not reflected here.
                    /// Example: with key K, this pattern is 'K_Cluster alerts resistance profiles
                    /// by organism - sau - *.png'.
                    /// </summary>
                    public static string ResistanceProfilesS_AureusPattern { get; private set; } = $"{Globals.SessionKey}_Cluster alerts resistance profiles by organism - sau - *.png";
                    /// <summary>
                    /// Uses the same form as the S. aureus pattern, with eco as the code. The
                    /// ByOrganism pattern above starts with 'Cluster alerts by organism', so it
                    /// cannot match names that start with 'Cluster alerts resistance profiles'.
                    /// </summary>
                    public static string ResistanceProfilesE_ColiPattern { get; private set; } = $"{Globals.SessionKey}_Cluster alerts resistance profiles by organism - eco - *.png";
                }
            }

        }
        /// <summary>
        /// Holds a second set of text files with short, unprefixed names. The Tables class below
        /// reads most of these properties, so renaming one here means updating its Tables entry as
        /// well.
        /// </summary>
        protected class FilteredOutputFiles
        {
            //1.1 Top 5 labs that sent the most isolates for each specimen year
            public static SessionFile TopFiveLabsBySpecimenYear { get; private set; } = new SessionFile("TopFiveLabsBySpecimenYear.txt");

            //3.4 Ratios of fully susceptible isolates by common resistance profile (Staph and E. Coli)
            public static SessionFile StaphResistanceProfilesRatio { get; private set; } = new SessionFile("StaphResistanceProfilesRatio.txt");
            /// <summary>
            /// Neither ratio file, nor the three SpecimenCategory totals files below, has a
            /// TableInfo entry in Tables; in this file they appear only in this class.
            /// </summary>
            public static SessionFile EcoliResistanceProfilesRatio { get; private set; } = new SessionFile("EcoliResistanceProfilesRatio.txt");

            //1.6.1 Top Ten Locations
            public static SessionFile TopTenLocations { get; private set; } = new SessionFile("TopTenLocations.txt");
            //1.7.1 Top Ten Locations by sex
            public static SessionFile TopTenLocationsBySex { get; private set; } = new SessionFile("TopTenLocationsBySex.txt");
            //1.6.1 Top Ten sorted by total frequency Location Type
            public static SessionFile SortedLocationTypes { get; private set; } = new SessionFile("SortedLocationTypes.txt");
            //1.7.1 Top Ten sorted by total frequency Location Type by Sex
            public static SessionFile SortedLocationTypesBySex { get; private set; } = new SessionFile("SortedLocationTypesBySex.txt");

            //1.8.1
            public static SessionFile OrganismTypes { get; private set; } = new SessionFile("OrganismTypes.txt");

            //1.2.1
            public static SessionFile TopTenOrganisms { get; private set; } = new SessionFile("TopTenOrganisms.txt");
            //1.3.1
            public static SessionFile TopTenOrganismsBySex { get; private set; } = new SessionFile("TopTenOrganismsBySex.txt");

            //2.1 Important species
            public static SessionFile ImportantSpecies { get; private set; } = new SessionFile("ImportantSpecies.txt");

            //1.5 Specimen Category - Total
            public static SessionFile SpecimenCategoryTotals { get; private set; } = new SessionFile("SpecimenCategoryTotals.txt");
            //1.5 Specimen Category - Female
            public static SessionFile SpecimenCategoryFemaleTotals { get; private set; } = new SessionFile("SpecimenCategoryFemaleTotals.txt");
            //1.5 Specimen Category - Male
            public static SessionFile SpecimenCategoryMaleTotals { get; private set; } = new SessionFile("SpecimenCategoryMaleTotals.txt");

            //1.5 Most frequent organism per specimen category
            public static SessionFile MostFrequentOrganismPerSpecimenCategory { get; private set; } = new SessionFile("MostFrequentOrganismPerSpecimenCategory.txt");

            //3.2 Gram positive/negative antibiogram based on new text
            public static SessionFile GramPositiveAntibiogram { get; private set; } = new SessionFile("GramPositiveAntibiogram.txt");
            /// <summary>
            /// The literal file name is GramPostiveLegend.txt, which is spelled differently from
            /// the property, so a search for the property name will not find the file on disk.
            /// </summary>
            public static SessionFile GramPositiveLegend { get; private set; } = new SessionFile("GramPostiveLegend.txt");
            public static SessionFile GramNegativeAntibiogram { get; private set; } = new SessionFile("GramNegativeAntibiogram.txt");
            /// <summary>
            /// Each antibiogram file has its own legend file, and Tables gives the legends a
            /// different third array from the antibiograms.
            /// </summary>
            public static SessionFile GramNegativeLegend { get; private set; } = new SessionFile("GramNegativeLegend.txt");

            //2.2 Important resistance
            public static SessionFile ImportantResistance { get; private set; } = new SessionFile("ImportantResistance.txt");

            //3.3.1 MDR-XDR-PDR summary based on new text
            public static SessionFile MDR_XDR_PDR_Summary { get; private set; } = new SessionFile("MDR_XDR_PDR_Summary.txt");
            //3.3.2a Top S aureus Resistance Profiles
            public static SessionFile TopStaphResistanceProfiles { get; private set; } = new SessionFile("TopStaphResistanceProfiles.txt");
            //3.3.2b Top Ecoli Resistance Profiles
            public static SessionFile TopEcoliResistanceProfiles { get; private set; } = new SessionFile("TopEcoliResistanceProfiles.txt");

            //4.2 Isolate trends - increasing and decreasing
            public static SessionFile OrganismTrendsIncreasing { get; private set; } = new SessionFile("OrganismTrendsIncreasing.txt");
            /// <summary>
            /// Increasing and decreasing trends use separate files, and each is wrapped by its own
            /// TableInfo in Tables.
            /// </summary>
            public static SessionFile OrganismTrendsDecreasing { get; private set; } = new SessionFile("OrganismTrendsDecreasing.txt");

            //5.2a Cluster alerts by organism
            public static SessionFile ClusterAlertsByOrganism { get; private set; } = new SessionFile("ClusterAlertsByOrganism.txt");
            //5.2b Cluster alerts resistance profiles
            public static SessionFile ClusterAlertsResProStaph { get; private set; } = new SessionFile("ClusterAlertsResProStaph.txt");
            public static SessionFile ClusterAlertsResProEcoli { get; private set; } = new SessionFile("ClusterAlertsResProEcoli.txt");

            //5.3a Data Completeness
            public static SessionFile DataCompleteness { get; private set; } = new SessionFile("DataCompleteness.txt");

            //5.3b Species dataset location
            public static SessionFile TopTenSpecimenTypesBySex { get; private set; } = new SessionFile("TopSpecimenTypesBySex.txt");
        }

        /// <summary>
        /// Each TableInfo pairs a FilteredOutputFiles entry with two integer arrays. Most entries
        /// pass {0, -1} and {0}. The exceptions are MostFrequentOrganismsPerSpecimenCategory ({0,
        /// 1} twice), both legends ({1, 3, 5}), ImportantResistance ({0, 1} as the third) and the
        /// three cluster alert tables (null). Since every initializer reads a FilteredOutputFiles
        /// property, touching this class first initializes that one.
        /// </summary>
        protected class Tables
        {
            //1.1 Top 5 labs that sent the most isolates for each specimen year
            public static TableInfo LaboratoryBySpecimenYear { get; private set; } = new TableInfo(FilteredOutputFiles.TopFiveLabsBySpecimenYear, new int[] { 0, -1 }, new int[] { 0 });

            //1.6.1 Top Ten Locations
            public static TableInfo TopTenLocations { get; private set; } = new TableInfo(FilteredOutputFiles.TopTenLocations, new int[] { 0, -1 }, new int[] { 0 });
            //1.7.1 Top Ten Locations by sex
            public static TableInfo TopTenLocationsBySex { get; private set; } = new TableInfo(FilteredOutputFiles.TopTenLocationsBySex, new int[] { 0, -1 }, new int[] { 0 });
            //1.6.1 Top Ten sorted by total frequency Location Type
            public static TableInfo SortedLocationTypes { get; private set; } = new TableInfo(FilteredOutputFiles.SortedLocationTypes, new int[] { 0, -1 }, new int[] { 0 });
            //1.7.1 Top Ten sorted by total frequency Location Type by Sex
            public static TableInfo SortedLocationTypesBySex { get; private set; } = new TableInfo(FilteredOutputFiles.SortedLocationTypesBySex, new int[] { 0, -1 }, new int[] { 0 });

            //1.8.1
            public static TableInfo OrganismTypes { get; private set; } = new TableInfo(FilteredOutputFiles.OrganismTypes, new int[] { 0, -1 }, new int[] { 0 });

            //1.2.1
            public static TableInfo TopTenOrganisms { get; private set; } = new TableInfo(FilteredOutputFiles.TopTenOrganisms, new int[] { 0, -1 }, new int[] { 0 });
            //1.3.1
            public static TableInfo TopTenOrganismsBySex { get; private set; } = new TableInfo(FilteredOutputFiles.TopTenOrganismsBySex, new int[] { 0, -1 }, new int[] { 0 });

            //2.1 Important species
            public static TableInfo ImportantSpecies { get; private set; } = new TableInfo(FilteredOutputFiles.ImportantSpecies, new int[] { 0, -1 }, new int[] { 0 });

            //1.5 Most frequent organism per specimen category
            public static TableInfo MostFrequentOrganismsPerSpecimenCategory { get; private set; } = new TableInfo(FilteredOutputFiles.MostFrequentOrganismPerSpecimenCategory, new int[] { 0, 1 }, new int[] { 0, 1 });

            //4.2 Organism trends
            public static TableInfo OrganismIncreasingTrends { get; private set; } = new TableInfo(FilteredOutputFiles.OrganismTrendsIncreasing, new int[] { 0, -1 }, new int[] { 0 });
            /// <summary>
            /// Built like OrganismIncreasingTrends with the same arrays, so the two trend tables
            /// differ only in their source file.
            /// </summary>
            public static TableInfo OrganismDecreasingTrends { get; private set; } = new TableInfo(FilteredOutputFiles.OrganismTrendsDecreasing, new int[] { 0, -1 }, new int[] { 0 });

            //3.2.1 Gram positive antibiogram
            public static TableInfo GramPositiveAntibiogram { get; private set; } = new TableInfo(FilteredOutputFiles.GramPositiveAntibiogram, new int[] { 0, -1 }, new int[] { 0 });
            /// <summary>
            /// Passes {1, 3, 5} as the third array where the Gram positive antibiogram above passes
            /// {0}. Keep the legend and antibiogram entries separate when changing either one.
            /// </summary>
            public static TableInfo GramPositiveAntibiogramLegend { get; private set; } = new TableInfo(FilteredOutputFiles.GramPositiveLegend, new int[] { 0, -1 }, new int[] { 1,3,5 });
            //3.2.2 Gram negative antibiogram
            public static TableInfo GramNegativeAntibiogram { get; private set; } = new TableInfo(FilteredOutputFiles.GramNegativeAntibiogram, new int[] { 0, -1 }, new int[] { 0 });
            /// <summary>
            /// Uses the same arrays as the Gram positive legend, so both legend tables are set up
            /// alike.
            /// </summary>
            public static TableInfo GramNegativeAntibiogramLegend { get; private set; } = new TableInfo(FilteredOutputFiles.GramNegativeLegend, new int[] { 0, -1 }, new int[] { 1, 3, 5 });


            //2.2 Important resistance
            public static TableInfo ImportantResistance { get; private set; } = new TableInfo(FilteredOutputFiles.ImportantResistance, new int[] { 0, -1 }, new int[] { 0,1 });

            //3.3.1 MDR/PDR summary based on new text
            public static TableInfo MDR_XDR_PDR_Summary { get; private set; } = new TableInfo(FilteredOutputFiles.MDR_XDR_PDR_Summary, new int[] { 0, -1 }, new int[] { 0 });
            //3.3.2a Top S aureus resistance profiles
            public static TableInfo TopStaphResistanceProfiles { get; private set; } = new TableInfo(FilteredOutputFiles.TopStaphResistanceProfiles, new int[] { 0, -1 }, new int[] { 0 });
            //3.3.2b Top Ecoli resistance profiles
            public static TableInfo TopEcoliResistanceProfiles { get; private set; } = new TableInfo(FilteredOutputFiles.TopEcoliResistanceProfiles, new int[] { 0, -1 }, new int[] { 0 });

            //5.2a Cluster alerts by organism
            public static TableInfo ClusterAlertsByOrganism { get; private set; } = new TableInfo(FilteredOutputFiles.ClusterAlertsByOrganism, new int[] { 0, -1 }, null);
            //5.2b Cluster alert resistance profiles
            public static TableInfo ClusterAlertsResistanceProfilesStaph { get; private set; } = new TableInfo(FilteredOutputFiles.ClusterAlertsResProStaph, new int[] { 0, -1 }, null);
            /// <summary>
            /// The three cluster alert tables are the only entries in this class that pass null as
            /// the third argument.
            /// </summary>
            public static TableInfo ClusterAlertsResistanceProfilesEcoli { get; private set; } = new TableInfo(FilteredOutputFiles.ClusterAlertsResProEcoli, new int[] { 0, -1 }, null);

            //5.3
            public static TableInfo DataCompleteness { get; private set; } = new TableInfo(FilteredOutputFiles.DataCompleteness, new int[] { 0, -1 }, new int[] { 0 });
            /// <summary>
            /// Reads the file whose literal name is TopSpecimenTypesBySex.txt, without 'Ten',
            /// although both this property and the FilteredOutputFiles property it reads include
            /// 'Ten'.
            /// </summary>
            public static TableInfo TopTenSpecimenTypesBySex { get; private set; } = new TableInfo(FilteredOutputFiles.TopTenSpecimenTypesBySex, new int[] { 0, -1 }, new int[] { 0 });
        }

        /// <summary>
        /// PieCharts is private, unlike the protected classes above, so only code inside
        /// EPI_DQ_ReportLibrary can reach these chart files. The protected members are also open to
        /// classes derived from it.
        /// </summary>
        private class PieCharts
        {
            //1.5 Specimen Category - Total
            public static SessionFile SpecimenCategorySummary { get; private set; } = new SessionFile("SpecimenCategorySummary.png");
            //1.5 Specimen Category - Female
            public static SessionFile SpecimenCategoryFemaleSummary { get; private set; } = new SessionFile("SpecimenCategoryFemaleSummary.png");
            //1.5 Specimen Category - Male
            public static SessionFile SpecimenCategoryMaleSummary { get; private set; } = new SessionFile("SpecimenCategoryMaleSummary.png");

            /// <summary>
            /// Holds eight category images, with no counterpart for the Other category that the
            /// text SpecimenCategories class has. The names also drop the 'Isolate listing summary'
            /// prefix used by the text files.
            /// </summary>
            public class SpecimenCategories
            {
                /// <summary>
                /// Each name in this class is the category followed by Organisms.png.
                /// </summary>
                public static SessionFile BloodOrganisms { get; private set; } = new SessionFile("BloodOrganisms.png");

                public static SessionFile EnvironmentalOrganisms { get; private set; } = new SessionFile("EnvironmentalOrganisms.png");

                public static SessionFile FoodOrganisms { get; private set; } = new SessionFile("FoodOrganisms.png");

                public static SessionFile GenitalOrganisms { get; private set; } = new SessionFile("GenitalOrganisms.png");

                public static SessionFile RespiratoryOrganisms { get; private set; } = new SessionFile("RespiratoryOrganisms.png");

                /// <summary>
                /// This property is named SoftTissueAndBodyFluidOrganisms, with the singular Fluid,
                /// while the text tables use SoftTissueAndBodyFluids, so each reference must use
                /// the spelling of its own class.
                /// </summary>
                public static SessionFile SoftTissueAndBodyFluidOrganisms { get; private set; } = new SessionFile("SoftTissueAndBodyFluidOrganisms.png");

                public static SessionFile StoolOrganisms { get; private set; } = new SessionFile("StoolOrganisms.png");

                /// <summary>
                /// The entries are listed alphabetically here, while the text category classes
                /// follow the 1.5.x section order starting with Urine, so position is no guide to
                /// which entries match.
                /// </summary>
                public static SessionFile UrineOrganisms { get; private set; } = new SessionFile("UrineOrganisms.png");
            }
            
        }
    }
}
