/*
 * Writes the laboratory setup held in the shared Globals state to a sectioned text settings file,
 * and builds a fresh default lab in that same state. SaveConfigurationFile writes the sections in
 * a fixed order: the header and breakpoint choices, then wards, institutions, departments,
 * antibiotics, panels, profiles, data fields, valid-entry lists, report layout, expert rules,
 * privacy and code-list settings. It then reads the written file back so Globals reflects what was
 * stored. CreateNewLabDefault resets Globals.Laboratory and fills in encoding,
 * breakpoint-notification, data-field, expert-rule, report and department defaults, but writes no
 * file itself.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using AMRIE.Library;
using TorroTec;

namespace CALNEVIO
{
    static partial class modConfigurationRoutines
    {

        /// <summary>
        /// modifyLabMode plays no part in writing; it is only passed on to ReadConfigurationFile
        /// once the file is complete.
        /// </summary>
        public static void SaveConfigurationFile(bool modifyLabMode = false)
        {

            int maxHeading;
            // Stays at its default value and is passed by reference to all three expert-rule
            // writers below, so any change one call makes is seen by the next.
            MacroSaveSelections saveMacroSchedule = default(MacroSaveSelections);

            // Maps a 0 or 1 index to the No/Yes text used for boolean report settings; the footer
            // flag below shows how a bool becomes that index.
            string[] num = new[] { "No", "Yes" };

            // The file name is rebuilt from the country and laboratory codes on every save and
            // stored back on the lab, so a change to either code saves under a new name.
            Globals.Laboratory.ConfigurationFile = MakeConfigFileName(Globals.Laboratory.CountryCode, Globals.Laboratory.LaboratoryCode);
            // A StreamWriter opened with only a path overwrites any existing file and writes
            // UTF-8. Every section below goes to this one writer, which the using block closes
            // before the file is read back.
            using (var sw = new System.IO.StreamWriter(Globals.s_applicationConfigPath + Globals.Laboratory.ConfigurationFile))
            {

                //write configuration header
                sw.WriteLine("[CALNEVIO Configuration File]");
                // The encoding marker line comes right after the header and before any value
                // lines.
                sw.WriteLine(ConfigurationHelper.UTF8EncodingLine);

                //write esential configuration variables
                var lab = Globals.Laboratory;
                sw.WriteLine("Configuration Version = " + String_Ext.NullSafeUpperInvariant(lab.ConfigFileVersion));

                // This line is left out entirely when the list is null, empty or whitespace, and
                // is trimmed otherwise.
                if (!string.IsNullOrWhiteSpace(lab.SupplementalDataFieldList))
                {
                    sw.WriteLine("Supplemental Data Field List = " + lab.SupplementalDataFieldList.Trim());
                }

                sw.WriteLine("Laboratory Name = " + lab.LaboratoryName);

                // Lab types are joined with commas in a fixed order, e.g. Animal and Food set give
                // "Animal,Food".
                var labTypes = new List<string>();
                if (lab.HumanLab) labTypes.Add("Human");
                if (lab.AnimalLab) labTypes.Add("Animal");
                if (lab.FoodLab) labTypes.Add("Food");
                if (lab.EnvironmentalLab) labTypes.Add("Environment");
                // With no type flag set the file still names Human, so this line is never empty.
                if (labTypes.Count == 0) labTypes.Add("Human");

                sw.WriteLine("Laboratory Types = " + string.Join(",", labTypes));
                // These flags are written only when true, so a false value is stored by leaving
                // the line out.
                if (lab.GlassMode) sw.WriteLine($"GLASS = {lab.GlassMode}");
                if (lab.EGASP_Mode) sw.WriteLine($"EGASP = {lab.EGASP_Mode}");
                // Notification values are written only when set: years and revision numbers above
                // zero, dates later than DateTime.MinValue. Numbers use invariant formatting and
                // dates use MacroDateFormat, so the file reads the same under any culture.
                if (lab.LegacyBreakpointsNotificationYear > 0) sw.WriteLine($"Legacy breakpoints notification year = {lab.LegacyBreakpointsNotificationYear.ToInvariant()}");
                if (lab.LegacyBreakpointsNotificationRevisionNumber > 0) sw.WriteLine($"Legacy breakpoints notification revision number = {lab.LegacyBreakpointsNotificationRevisionNumber.ToInvariant()}");
                if (lab.LegacyBreakpointsNotificationDate > DateTime.MinValue) sw.WriteLine($"Legacy breakpoints notification date = {lab.LegacyBreakpointsNotificationDate.ToInvarientString(DateFormatStrings.MacroDateFormat)}");
                if (lab.DynamicBreakpointsNotificationYear > 0) sw.WriteLine($"Dynamic breakpoints notification year = {lab.DynamicBreakpointsNotificationYear.ToInvariant()}");
                if (lab.DynamicBreakpointsNotificationDate > DateTime.MinValue) sw.WriteLine($"Dynamic breakpoints notification date = {lab.DynamicBreakpointsNotificationDate.ToInvarientString(DateFormatStrings.MacroDateFormat)}");

                // The recommendation year and date are stored only while dynamic breakpoints are
                // off; once they are on, both lines are dropped even if the values are set. The
                // on/off flag itself is always written.
                if (!lab.UseDynamicBreakpoints)
                {
                    if (lab.DynamicBreakpointsRecommendationYear > 0) sw.WriteLine($"Dynamic breakpoints recommendation year = {lab.DynamicBreakpointsRecommendationYear.ToInvariant()}");
                    if (lab.DynamicBreakpointsRecommendationDate > DateTime.MinValue) sw.WriteLine($"Dynamic breakpoints recommendation date = {lab.DynamicBreakpointsRecommendationDate.ToInvarientString(DateFormatStrings.MacroDateFormat)}");
                }

                sw.WriteLine($"Use dynamic breakpoints = {lab.UseDynamicBreakpoints}");

                // Engine settings are skipped as a whole when there is no engine configuration.
                // List settings are joined with "|", e.g. breakpoint types A and B give "A|B". A
                // null list omits its line, while an empty list writes the key with an empty
                // value.
                if ((lab.AMR_EngineConfig) != null)
                {
                    sw.WriteLine($"Round half dilutions = {lab.AMR_EngineConfig.RoundHalfDilutions}");
                    sw.WriteLine($"Use intrinsic resistance rules = {lab.AMR_EngineConfig.UseIntrinsicResistanceRules}");
                    if (lab.AMR_EngineConfig.GuidelineYear > 0) sw.WriteLine($"Guideline year = {lab.AMR_EngineConfig.GuidelineYear.ToInvariant()}");
                    if (lab.AMR_EngineConfig.PrioritizedBreakpointTypes != null)
                        sw.WriteLine($"Breakpoint types = {(string.Join("|", lab.AMR_EngineConfig.PrioritizedBreakpointTypes))}");
                    if (lab.AMR_EngineConfig.PrioritizedSitesOfInfection != null)
                        sw.WriteLine($"Sites of infection = {(string.Join("|", lab.AMR_EngineConfig.PrioritizedSitesOfInfection))}");
                    if (lab.AMR_EngineConfig.DisabledSitesOfInfection != null)
                        sw.WriteLine($"Disabled sites of infection = {(string.Join("|", lab.AMR_EngineConfig.DisabledSitesOfInfection))}");
                    if (!string.IsNullOrEmpty(lab.AMR_EngineConfig.UserDefinedBreakpointsFile))
                        sw.WriteLine($"User-defined breakpoints file = {lab.AMR_EngineConfig.UserDefinedBreakpointsFile}");
                }

                sw.WriteLine();

                //write wards
                sw.WriteLine("[Wards]");

                // The location array is treated as 1-based: index 0 is skipped, and the comparison
                // array gets one extra slot so its indexes match the source.
                int locCount = Globals.s_locations.GetUpperBound(0);
                var locationList = new string[locCount + 1];
                for (int locNum = 1, loopTo = locCount; locNum <= loopTo; locNum++)
                {
                    {
                        // Builds a tab-joined key of code, name, type, department and institution
                        // for this ward. Concatenating a null field gives an empty piece, so null
                        // and empty compare equal.
                        ref var withBlock = ref Globals.s_locations[locNum];
                        locationList[locNum] = withBlock.LocationCode + "\t" + withBlock.LocationName + "\t" + withBlock.LocationType + "\t" + withBlock.PatientDepartment + "\t" + withBlock.LocationInstitution;
                    }

                    // Compares this key with every earlier ward, and only the first of identical
                    // wards is written. E.g. if wards 2 and 5 share all five fields, ward 5 is
                    // skipped. The check grows quadratically with the number of wards.
                    bool duplicate = false;
                    for (int j = 1, loopTo1 = locNum - 1; j <= loopTo1; j++)
                    {
                        if ((locationList[locNum] ?? "") == (locationList[j] ?? ""))
                        {
                            duplicate = true;
                            break;
                        }
                    }

                    if (!duplicate)
                    {
                        var loc = Globals.s_locations[locNum];
                        // Each ward row has six columns, with an empty fourth column between type
                        // and department. Each value passes through EncodeCommaDelimited, and
                        // columns are separated by ConfigFileTableDelimiter.
                        string ward =
                            $"{loc.LocationCode.EncodeCommaDelimited()}" +
                            $"{ConfigFileTableDelimiter}" +
                            $"{loc.LocationName.EncodeCommaDelimited()}" +
                            $"{ConfigFileTableDelimiter}" +
                            $"{loc.LocationType.EncodeCommaDelimited()}" +
                            $"{ConfigFileTableDelimiter}" +
                            $"{string.Empty.EncodeCommaDelimited()}" +
                            $"{ConfigFileTableDelimiter}" +
                            $"{loc.PatientDepartment.EncodeCommaDelimited()}" +
                            $"{ConfigFileTableDelimiter}" +
                            $"{loc.LocationInstitution.EncodeCommaDelimited()}";
                        sw.WriteLine(ward);
                    }

                }

                sw.WriteLine();

                //write institutions
                sw.WriteLine("[Institutions]");

                // Institutions follow the same 1-based, first-one-wins duplicate rule as wards,
                // keyed on code and text.
                int instCount = Globals.s_institutions.GetUpperBound(0);
                var instList = new string[instCount + 1];
                for (int instNum = 1, loopTo2 = instCount; instNum <= loopTo2; instNum++)
                {
                    {
                        ref var withBlock1 = ref Globals.s_institutions[instNum];
                        instList[instNum] = withBlock1.Code + "\t" + withBlock1.Text;
                    }

                    bool duplicate = false;
                    for (int j = 1, loopTo3 = instNum - 1; j <= loopTo3; j++)
                    {
                        if ((instList[instNum] ?? "") == (instList[j] ?? ""))
                        {
                            duplicate = true;
                            break;
                        }
                    }

                    if (!duplicate)
                    {
                        var inst = Globals.s_institutions[instNum];
                        string institution = $"{inst.Code.EncodeCommaDelimited()}" +
                            $"{ConfigFileTableDelimiter}" +
                            $"{inst.Text.EncodeCommaDelimited()}";
                        sw.WriteLine(institution);
                    }

                }

                sw.WriteLine();

                //write departments
                sw.WriteLine("[Departments]");

                // Departments follow the same 1-based, first-one-wins duplicate rule, keyed on
                // code and text.
                int depCount = Globals.s_departments.GetUpperBound(0);
                var depList = new string[depCount + 1];
                for (int depNum = 1, loopTo4 = depCount; depNum <= loopTo4; depNum++)
                {
                    {
                        ref var withBlock2 = ref Globals.s_departments[depNum];
                        depList[depNum] = withBlock2.Code + "\t" + withBlock2.Text;
                    }

                    bool duplicate = false;
                    for (int j = 1, loopTo5 = depNum - 1; j <= loopTo5; j++)
                    {
                        if ((depList[depNum] ?? "") == (depList[j] ?? ""))
                        {
                            duplicate = true;
                            break;
                        }
                    }

                    if (!duplicate)
                    {
                        var dept = Globals.s_departments[depNum];
                        string department = $"{dept.Code.EncodeCommaDelimited()}" +
                            $"{ConfigFileTableDelimiter}" +
                            $"{dept.Text.EncodeCommaDelimited()}";
                        sw.WriteLine(department);
                    }

                }

                sw.WriteLine();

                //write antibiotics
                sw.WriteLine("[Antibiotics]");
                sw.WriteLine("Antibiotic Code List Version = A");
                sw.WriteLine("Default Breakpoints = " + Globals.Laboratory.BreakpointReference);
                // The default test method value indexes s_testMethodText, so it must lie within
                // that array's bounds.
                sw.WriteLine("Default Test Method = " + Globals.s_testMethodText[Globals.Laboratory.DefaultTestMethod]);

                // One row per lab drug from index 1. Each row holds the code, the English name
                // passed through Quote with the comma delimiter, and then breakpoint columns whose
                // shape depends on the test method.
                for (int i = 1, loopTo6 = Globals.s_labDrugs.GetUpperBound(0); i <= loopTo6; i++)
                {
                    {
                        ref var withBlock3 = ref Globals.s_labDrugs[i];
                        var antibiotic = withBlock3.DrugNameCompleteEnglish;
                        sw.Write(withBlock3.DrugCodeComplete + "," + antibiotic.Quote(",", false, "\"\"") + ",");
                    }

                    // Disk drugs get three columns derived from the two defaults, and both zero
                    // give ",,". When low <= high and low > 0, e.g. low 14 and high 16, the row
                    // ends "13,14-16,17": low minus 1, the range, high plus 1. Low 0 with high 16
                    // fills only the last column: ",,17". When low > high, e.g. 20 and 18, the
                    // middle column stays empty: "19,,19".
                    if (Globals.s_labDrugs[i].TestMethod == Drug.TestCodes.Disk)
                    {
                        if (Globals.s_labDrugs[i].LowBreakpointDefault == 0f & Globals.s_labDrugs[i].HighBreakpointDefault == 0f)
                        {
                            sw.WriteLine(",,");
                        }
                        else if (Globals.s_labDrugs[i].LowBreakpointDefault <= Globals.s_labDrugs[i].HighBreakpointDefault)
                        {
                            if (Globals.s_labDrugs[i].LowBreakpointDefault > 0f)
                            {
                                sw.WriteLine((Globals.s_labDrugs[i].LowBreakpointDefault - 1f).ToInvariant().Trim()
                                    + "," + Globals.s_labDrugs[i].LowBreakpointDefault.ToInvariant().Trim()
                                    + "-" + Globals.s_labDrugs[i].HighBreakpointDefault.ToInvariant().Trim()
                                    + "," + (Globals.s_labDrugs[i].HighBreakpointDefault + 1f).ToInvariant().Trim());
                            }
                            else
                            {
                                sw.WriteLine(",," + (Globals.s_labDrugs[i].HighBreakpointDefault + 1f).ToInvariant().Trim());
                            }
                        }
                        else
                        {
                            sw.WriteLine((Globals.s_labDrugs[i].LowBreakpointDefault - 1f).ToInvariant().Trim()
                                + ",," + (Globals.s_labDrugs[i].HighBreakpointDefault + 1f).ToInvariant().Trim());
                        }
                    }
                    else if (Globals.s_labDrugs[i].LowBreakpointDefault == 0f & Globals.s_labDrugs[i].HighBreakpointDefault == 0f)
                    {
                        sw.WriteLine(",,");
                    }
                    else
                    {
                        sw.WriteLine(Globals.s_labDrugs[i].LowBreakpointDefault.ToInvariant().Trim()
                            + "," + Globals.s_labDrugs[i].HighBreakpointDefault.ToInvariant().Trim());
                    }
                }

                sw.WriteLine();
                //write special
                sw.WriteLine("[Antibiotic Species-Specific Breakpoints]");
                // Each row holds the organism code, the drug code looked up through DrugNumber in
                // s_labDrugs, and the low and high values. DrugNumber must be a valid s_labDrugs
                // index. Commas inside any value become "|" so they cannot split the
                // comma-separated row.
                for (int i = 1, loopTo7 = Globals.s_configFileSpeciesSpecificBreakpoints.GetUpperBound(0); i <= loopTo7; i++)
                {
                    ref var withBlock4 = ref Globals.s_configFileSpeciesSpecificBreakpoints[i];
                    sw.Write(withBlock4.OrganismCode.NullSafeString().Replace(",", "|") + ",");
                    sw.Write(Globals.s_labDrugs[withBlock4.DrugNumber].DrugCodeComplete.NullSafeString().Replace(",", "|") + ",");
                    string breakpoints = withBlock4.LowSpecial.ToInvariant().Trim().Replace(",", "|") + ","
                        + withBlock4.HighSpecial.ToInvariant().Trim().Replace(",", "|");
                    sw.Write(breakpoints);
                    // A fourth column is added only when site of infection, host or breakpoint
                    // type has text. It then holds all three joined by ConfigFileTableDelimiter,
                    // blanks included; rows without them keep three columns.
                    if (!string.IsNullOrWhiteSpace(withBlock4.SiteOfInfection) || !string.IsNullOrWhiteSpace(withBlock4.Host) || !string.IsNullOrWhiteSpace(withBlock4.BreakpointType))
                    {
                        string breakpoints2 = $"{withBlock4.SiteOfInfection.NullSafeString().Replace(",", "|")}{ConfigFileTableDelimiter}" +
                            $"{withBlock4.Host.NullSafeString().Replace(",", "|")}{ConfigFileTableDelimiter}" +
                            $"{withBlock4.BreakpointType.NullSafeString().Replace(",", "|")}";
                        sw.Write("," + breakpoints2);
                    }
                    sw.WriteLine();
                }

                sw.WriteLine();

                //write panels
                sw.WriteLine("[Antibiotic Panels]");

                // Panels are numbered 1 to s_numPanels and take their names from s_profileNames,
                // the same array the profiles section uses. Each name is padded with spaces and
                // cut to exactly 25 characters before "=  ".
                for (int i = 1, loopTo8 = Globals.s_numPanels; i <= loopTo8; i++)
                {
                    sw.Write(Strings.Left(Globals.s_profileNames[i] + Strings.Space(25), 25) + "=  ");
                    // Decides whether every included drug in this panel is marked with X or with
                    // its stored sequence number.
                    bool defaultSequence = IfPanelDefaultAntibioticSequence(ref i, ref Globals.s_drugPanels);
                    // One column per lab drug, with a comma after every column except the last, so
                    // every panel row has the same number of columns. A zero in s_drugPanels
                    // leaves the column empty.
                    for (int j = 1, loopTo9 = Globals.s_labDrugs.GetUpperBound(0); j <= loopTo9; j++)
                    {
                        if (Globals.s_drugPanels[i, j] == 0)
                        {
                            sw.Write("");
                        }
                        else
                        {
                            if (defaultSequence)
                            {
                                // s_drugPanelsSelective picks the wrapping: 0 is plain, 1
                                // parentheses, 2 square brackets. E.g. sequence 3 with value 1
                                // writes "(3)", or "(X)" in default sequence. Any other value
                                // writes nothing in that column.
                                switch (Globals.s_drugPanelsSelective[i, j])
                                {
                                    case 0:
                                        {
                                            sw.Write("X");
                                            break;
                                        }

                                    case 1:
                                        {
                                            sw.Write("(X)");
                                            break;
                                        }

                                    case 2:
                                        {
                                            sw.Write("[X]");
                                            break;
                                        }
                                }
                            }
                            else
                            {
                                switch (Globals.s_drugPanelsSelective[i, j])
                                {
                                    case 0:
                                        {
                                            sw.Write(Globals.s_drugPanels[i, j].ToString());
                                            break;
                                        }

                                    case 1:
                                        {
                                            sw.Write("(" + Globals.s_drugPanels[i, j].ToString() + ")");
                                            break;
                                        }

                                    case 2:
                                        {
                                            sw.Write("[" + Globals.s_drugPanels[i, j].ToString() + "]");
                                            break;
                                        }
                                }
                            }
                        }

                        if (j != Globals.s_labDrugs.GetUpperBound(0))
                            sw.Write(",");
                    }

                    sw.WriteLine();

                }

                sw.WriteLine();

                //write profiles
                sw.WriteLine("[Antibiotic Profiles]");

                // Profiles with no drugs are left out. Drugs are listed by code; the first
                // s_numProfileDrugsPrimary of them are primary and the rest are wrapped in
                // parentheses. E.g. total 5 and primary 3 give "A,B,C (D,E)": j=3 matches primary
                // and opens " (", and j=5 matches total and closes ")".
                for (int i = 1, loopTo10 = Globals.s_profileNames.GetUpperBound(0); i <= loopTo10; i++)
                {
                    if (Globals.s_numProfileDrugsTotal[i] != 0)
                    {
                        sw.Write(Globals.s_profileNames[i] + " = ");
                        for (int j = 1, loopTo11 = Globals.s_numProfileDrugsTotal[i]; j <= loopTo11; j++)
                        {
                            {
                                sw.Write(Globals.s_labDrugs[Globals.s_profileDrugs[i, j]].DrugCodeComplete);
                                int switchExpr = j;
                                // The primary test comes first. So when primary equals total, the
                                // last drug takes this branch and, since total is not greater,
                                // writes nothing after its code.
                                if (switchExpr == Globals.s_numProfileDrugsPrimary[i])
                                {
                                    if (Globals.s_numProfileDrugsTotal[i] > Globals.s_numProfileDrugsPrimary[i])
                                        sw.Write(" (");
                                }
                                else if (switchExpr == Globals.s_numProfileDrugsTotal[i])
                                {
                                    if (Globals.s_numProfileDrugsTotal[i] > Globals.s_numProfileDrugsPrimary[i])
                                        sw.Write(")");
                                }
                                else
                                {
                                    sw.Write(",");
                                }
                            }

                        }

                        sw.WriteLine();
                    }

                }

                sw.WriteLine();

                //write hardware
                sw.WriteLine("[Hardware]");
                sw.Write("Caliper = ");
                if (!Globals.Laboratory.Caliper)
                {
                    sw.WriteLine("No");
                }
                else
                {
                    sw.WriteLine("Yes");
                }

                // An empty port is filled in on the shared lab object as well as in the file: COM1
                // when a caliper is in use, NONE otherwise. Saving therefore changes
                // Globals.Laboratory.
                if (string.IsNullOrEmpty(Globals.Laboratory.CaliperPort))
                {
                    if (Globals.Laboratory.Caliper)
                    {
                        Globals.Laboratory.CaliperPort = "COM1";
                    }
                    else
                    {
                        Globals.Laboratory.CaliperPort = "NONE";
                    }
                }

                sw.WriteLine("Caliper Port = " + Globals.Laboratory.CaliperPort);
                sw.WriteLine();

                //write datafields
                sw.WriteLine("[Data fields]");

                string ab = "Human-Animal-Food-Environment";
                // Only data fields 1 to s_numLabDataFieldsWithoutAbx are written. Each row holds
                // description, database name, length, type, category, lab types and
                // Include/Exclude.
                for (int i = 1, loopTo12 = Globals.s_numLabDataFieldsWithoutAbx; i <= loopTo12; i++)
                {
                    // Lab types build a hyphen-separated list in a fixed order, and the trailing
                    // hyphen is then cut. E.g. Human and Food give "Human-Food"; with no flag set
                    // the column is empty.
                    ab = string.Empty;
                    {
                        ref var withBlock5 = ref Globals.s_labDataFields[i];
                        if (withBlock5.Human)
                            ab = "Human-";
                        if (withBlock5.Animal)
                            ab += "Animal-";
                        if (withBlock5.Food)
                            ab += "Food-";
                        if (withBlock5.Environment)
                            ab += "Environment-";
                        if (!string.IsNullOrEmpty(ab))
                            ab = Strings.Left(ab, Strings.Len(ab) - 1);

                        string description = withBlock5.Description;
                        string dbName = withBlock5.dbName;
                        string delimiter = ",";
                        // Description and database name pass through Quote with the comma
                        // delimiter so they can sit in the comma-separated row.
                        description = description.Quote(delimiter, false, "\"\"");
                        dbName = dbName.Quote(delimiter, false, "\"\"");

                        string plotStatus;
                        // IsolateListing alone decides whether the last column reads Include or
                        // Exclude.
                        if (withBlock5.IsolateListing)
                        {
                            plotStatus = "Include";
                        }
                        else
                        {
                            plotStatus = "Exclude";
                        }
                        sw.WriteLine(description + ","
                            + dbName + "," + withBlock5.dbLength.ToString() + "," + withBlock5.dbType
                            + "," + withBlock5.Category + "," + ab + "," + plotStatus);
                    }
                }


                //save data valid entry file parameters
                bool dvefd = false;
                // Valid-entry settings are copied from the session's temporary file only when that
                // file exists; otherwise no valid-entry sections appear.
                if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileValidEntriesSession, true, ref dvefd))
                {
                    using (var srdvf = new System.IO.StreamReader(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession))
                    {


                        while (!srdvf.EndOfStream)
                        {
                            string textLineOfDVEF = srdvf.ReadLine();
                            // A blank line is written before each line starting with "[", which
                            // separates each copied section from the one before. Blank source
                            // lines are dropped below, so these inserted lines are the only
                            // separators.
                            if (Strings.Left(textLineOfDVEF.Trim(), 1) == "[")
                                sw.WriteLine(string.Empty);

                            // Key names are rewritten to the names this file uses. Replace is
                            // case-sensitive and matches these words anywhere in the line, values
                            // included.
                            textLineOfDVEF = textLineOfDVEF.Replace("Valid Entry Method", "List type");
                            textLineOfDVEF = textLineOfDVEF.Replace("Valid Entry File", "File");
                            textLineOfDVEF = textLineOfDVEF.Replace("Valid Code Field", "CALNEVIO code field");
                            textLineOfDVEF = textLineOfDVEF.Replace("Valid Text Field", "Description field");

                            if (!string.IsNullOrWhiteSpace(textLineOfDVEF))
                            {
                                sw.WriteLine(textLineOfDVEF);
                            }

                        }

                    }

                }

                if (true)
                {

                    sw.WriteLine();

                    sw.WriteLine("[Clinical report format]");
                    {
                        ref var withBlock6 = ref Globals.s_clinicalReportFormat;

                        //save report format
                        sw.WriteLine("Number of reports per page = " + withBlock6.NumberOfReportsPerPage.ToString());
                        if (!string.IsNullOrWhiteSpace(withBlock6.LogoFile))
                        {
                            sw.WriteLine($"Logo file = {withBlock6.LogoFile}");
                        }

                        sw.WriteLine("Begin report = Line " + withBlock6.BeginReport.ToString());

                        string headingRef;

                        // Heading lines run from index 1 to Count minus 1, so index 0 is never
                        // written. Each key carries a font and alignment suffix built by
                        // DefineFontDescriptionText, and a blank heading is stored as BlankLine
                        // rather than as an empty value.
                        for (int i = 1, loopTo13 = withBlock6.ReportHeading.Count() - 1; i <= loopTo13; i++) // save report heading
                        {
                            bool spaceBetween = true;
                            headingRef = DefineFontDescriptionText(ref withBlock6.ReportHeadingFont[i], ref withBlock6.ReportHeadingAlignment[i], ref spaceBetween);
                            sw.Write("Heading Text" + headingRef + " = ");
                            if (!string.IsNullOrWhiteSpace(withBlock6.ReportHeading[i]))
                            {
                                sw.WriteLine(withBlock6.ReportHeading[i]);
                            }
                            else
                            {
                                sw.WriteLine(BlankLine);
                            }

                        }

                        maxHeading = 0;
                        // Conversions.ToInteger turns true into -1 and false into 0, so Math.Abs
                        // gives index 1 or 0 into num: true writes Yes, false writes No. The three
                        // flags at the end of this section use the same conversion.
                        sw.WriteLine("Include Footer = " + num[Math.Abs(Conversions.ToInteger(withBlock6.ReportFooterInclude))]); // write report footer
                        // maxHeading ends as the highest footer index that has text. Footer lines
                        // past it are not written, while empty lines before it are kept as empty
                        // values. E.g. footers "A", "", "B", "", "" give three lines, the second
                        // one empty.
                        for (int i = 1, loopTo14 = withBlock6.ReportFooter.GetUpperBound(0); i <= loopTo14; i++)
                        {
                            if (!string.IsNullOrEmpty(withBlock6.ReportFooter[i]))
                            {
                                maxHeading = i;
                            }
                        }

                        for (int i = 1, loopTo15 = maxHeading; i <= loopTo15; i++)
                        {
                            bool spaceBetween = true;
                            string footerRef = DefineFontDescriptionText(ref withBlock6.ReportFooterFont[i], ref withBlock6.ReportFooterAlignment[i], ref spaceBetween);
                            sw.Write("Footer Text" + footerRef + " = ");
                            if (!string.IsNullOrEmpty(withBlock6.ReportFooter[i]))
                            {
                                // Footer text passes through Quote with "=" as the delimiter,
                                // because the line itself is written as key = value.
                                sw.WriteLine(withBlock6.ReportFooter[i].Quote("=", false, "\"\""));
                            }
                            else
                            {
                                sw.WriteLine(string.Empty);
                            }
                        }

                        // Throwaway alignment and spacing values are passed because only the font
                        // description is written for data fields.
                        int tempRef = 0;
                        bool tempBool = false;
                        sw.WriteLine("Data Fields Font = " + DefineFontDescriptionText(ref withBlock6.DataFieldsFont, ref tempRef, ref tempBool));
                        // The three field lists hold indexes into s_labDataFields, and every index
                        // must be valid there. Each entry is written in list order as its own line
                        // under a repeated key, using the field's database name.
                        for (int i = 1, loopTo16 = withBlock6.DataFieldsClinical1.GetUpperBound(0); i <= loopTo16; i++)
                        {
                            sw.WriteLine("Data Fields Top Left = " + Globals.s_labDataFields[withBlock6.DataFieldsClinical1[i]].dbName);
                        }

                        for (int i = 1, loopTo17 = withBlock6.DataFieldsClinical2.GetUpperBound(0); i <= loopTo17; i++)
                        {
                            sw.WriteLine("Data Fields Top Right = " + Globals.s_labDataFields[withBlock6.DataFieldsClinical2[i]].dbName);
                        }

                        for (int i = 1, loopTo18 = withBlock6.DataFieldsResults.GetUpperBound(0); i <= loopTo18; i++)
                        {
                            sw.WriteLine("Data Fields Results = " + Globals.s_labDataFields[withBlock6.DataFieldsResults[i]].dbName);
                        }

                        sw.WriteLine("Measurements And Interpretations = " + num[Math.Abs(Conversions.ToInteger(withBlock6.MeasurementsAndInterpretations))]);
                        sw.WriteLine("Conditional antibiotic reporting = " + num[Math.Abs(Conversions.ToInteger(withBlock6.ConditionalAntibioticReporting))]);
                        sw.WriteLine("Print clinical message = " + num[Math.Abs(Conversions.ToInteger(withBlock6.PrintClinicalMessage))]);
                    }
                }

                sw.WriteLine();

                //save expert rules

                // antibiotic reporting rules
                string bulkReportElement = "SELECTIVE ANTIBIOTIC REPORTING RULES";
                string parameterCoding = string.Empty;
                // Each call writes one rule section, named by its element string, to this same
                // writer, after the blank line that ends the report section.
                modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref bulkReportElement, sw, ref parameterCoding, ref saveMacroSchedule, ref Globals.s_expertRulesAbxReporting);
                sw.WriteLine();
                // antibiotic interpretation rules
                string bulkReportElement2 = "ANTIBIOTIC INTERPRETATION RULES";
                string parameterCoding2 = string.Empty;
                modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref bulkReportElement2, sw, ref parameterCoding2, ref saveMacroSchedule, ref Globals.s_expertRulesAbxInterpretation);
                sw.WriteLine();

                // user-defined rules
                string bulkReportElement3 = "ALERT RULES";
                string parameterCoding3 = string.Empty;
                modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref bulkReportElement3, sw, ref parameterCoding3, ref saveMacroSchedule, ref Globals.s_expertRulesUserDefined);

                //OPTIONAL SETTINGS
                if (!string.IsNullOrEmpty(Globals.Laboratory.ClusterWard2DaysPriorField) ||
                    !string.IsNullOrEmpty(Globals.Laboratory.ClusterSecondaryPatientIDField) ||
                    !string.IsNullOrEmpty(Globals.Laboratory.ClusterIsolateIDField) ||
                    !string.IsNullOrEmpty(Globals.Laboratory.ClusterEncounterIDField) ||
                    !string.IsNullOrEmpty(Globals.Laboratory.ClusterOriginalInstitutionCode))
                {
                    sw.WriteLine();
                    sw.WriteLine("[Additional Cluster Fields]");
                    sw.WriteLine($"Ward2DaysPrior={Globals.Laboratory.ClusterWard2DaysPriorField}");
                    sw.WriteLine($"SecondaryPatientID={Globals.Laboratory.ClusterSecondaryPatientIDField}");
                    sw.WriteLine($"IsolateID={Globals.Laboratory.ClusterIsolateIDField}");
                    sw.WriteLine($"IsolateIDVariesOnRefinalization={Globals.Laboratory.ClusterIsolateIDVariesOnRefinalization}");
                    sw.WriteLine($"EncounterID={Globals.Laboratory.ClusterEncounterIDField}");
                    sw.WriteLine($"OriginalInstitutionCode={Globals.Laboratory.ClusterOriginalInstitutionCode}");
                }

                //WRITE ENCRYPTION SETTINGS
                sw.WriteLine();
                sw.WriteLine("[Encryption settings]");
                // Both field lists are comma-joined and must be non-null, because String.Join
                // throws on a null list.
                sw.WriteLine($"Encrypted fields = {String.Join(",", Globals.Laboratory.EncryptionSettings.EncryptedFields)}");
                sw.WriteLine($"Deleted fields = {String.Join(",", Globals.Laboratory.EncryptionSettings.DeletedFields)}");
                // The secret word reaches the file only as the output of EncryptSecretWord.
                sw.WriteLine($"Encrypted secret word ciphertext = {SecretWordProtection.EncryptSecretWord(Globals.Laboratory.EncryptionSettings.SecretWord)}");
                sw.WriteLine($"Encrypted field length = {Globals.Laboratory.EncryptionSettings.EncryptedFieldLength}");
                sw.WriteLine($"Include underscores = {Globals.Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue}");
                sw.WriteLine($"Hexadecimal protected value = {Globals.Laboratory.EncryptionSettings.HexadecimalProtectedValue}");
                sw.WriteLine($"Age protection = {Globals.Laboratory.EncryptionSettings.AgeProtection}");
                sw.WriteLine($"Date of birth protection = {Globals.Laboratory.EncryptionSettings.DateOfBirthProtection}");
                sw.WriteLine($"Other date protection = {Globals.Laboratory.EncryptionSettings.OtherDateProtection}");
                sw.WriteLine($"Add or subtract days = {Globals.Laboratory.EncryptionSettings.AddOrSubtractDays}");
                sw.WriteLine($"Add days = {Globals.Laboratory.EncryptionSettings.AddDays}");
                sw.WriteLine($"Shift days = {Globals.Laboratory.EncryptionSettings.ShiftDays}");

                //WRITE CODE LIST SETTINGS
                sw.WriteLine();
                sw.WriteLine("[Code list settings]");
                sw.WriteLine($"File origin = {Globals.Laboratory.CodeListFileOrigin}");
                // The code page is written with invariant formatting, e.g. 65001 for UTF-8.
                sw.WriteLine($"Code page = {Globals.Laboratory.CodeListCodePage.ToInvariant()}");

            }

            // This runs after the using block has closed the writer, so the read sees the complete
            // file. It reloads Globals from what was just written, including values this save
            // filled in, such as the caliper port.
            ReadConfigurationFile(modifyLabMode, true);
        }

        public static void CreateNewLabDefault(bool glassMode = false, bool useDataDrivenFields = false)
        {
            // The new lab starts with no file name; SaveConfigurationFile derives one from the
            // country and laboratory codes when it writes.
            Globals.Laboratory.ConfigurationFile = string.Empty;

            // InitializeLaboratory runs before the defaults below, so the later assignments take
            // precedence over whatever it sets for the same values.
            InitializeLaboratory(glassMode);

            // Code lists default to Unicode with UTF-8's code page, 65001.
            Globals.Laboratory.CodeListFileOrigin = EncodingHelper.FileTypes.Unicode;
            Globals.Laboratory.CodeListCodePage = System.Text.Encoding.UTF8.CodePage;

            // The legacy notification year and revision come from the breakpoint table constants.
            // DateTime.MaxValue is later than MinValue, so SaveConfigurationFile will write this
            // date.
            Globals.Laboratory.LegacyBreakpointsNotificationYear = AMRIE.Library.Constants.BreakpointTableRevisionYear;
            Globals.Laboratory.LegacyBreakpointsNotificationRevisionNumber = AMRIE.Library.Constants.BreakpointTableRevisionMinorChangeNumber;
            Globals.Laboratory.LegacyBreakpointsNotificationDate = DateTime.MaxValue; //set to max so guidelines applied are always the latest

            // Core data fields are defined only when fields are not data driven; otherwise
            // s_labDataFields is left as it is.
            if (!useDataDrivenFields)
            {
                modDatabaseTools.DefineCoreDataFields(ref Globals.s_labDataFields);
            }

            //read default expert rules
            ReadPredefinedExpertRules();

            // ReadExpertRules takes every argument by reference, so the values are copied into
            // locals first. The file name is copied back afterwards, keeping any change the call
            // makes to it.
            var cfgFileTmp = Globals.Laboratory.ConfigurationFile;
            string textformatRef = DataFileFormats.Text;
            string bulkReportElement = "MODIFY ANTIBIOTIC INTERPRETATIONS";
            string parameterCoding = string.Empty;
            bool formShow = true;
            modAnalysisRoutines.ExpertRules.ReadExpertRules(ref Globals.s_applicationConfigPath, ref cfgFileTmp, ref textformatRef, ref bulkReportElement
                , ref Globals.s_expertRulesAbxInterpretation, ref parameterCoding, ref formShow);
            Globals.Laboratory.ConfigurationFile = cfgFileTmp;

            // The default report format is set, and then the department list is replaced with the
            // default list loaded from the application code path, discarding the current
            // departments.
            DefineDefaultClinicalReportFormat();

            // departments
            Globals.s_departments = DepartmentTypes.DefaultList(Globals.s_applicationCodePath);
        }

    }
}
