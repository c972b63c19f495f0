/*
 * Carries antibiotic profile selections between an in-memory table and lab config text files.
 * SaveChangesToConfigFiles matches included rows to LAB* files by file extension, builds "Profile
 * = codes" lines and passes them to ExportProfilesToConfig, which rewrites the [Antibiotic
 * Profiles] section. ReadAllAvailableConfigDrugs and ReadConfigAntibiotics parse each file's
 * [Antibiotics] section into Drug objects keyed by code. UpdateCurrentInstance writes the same
 * selections into caller-owned, 1-based arrays, mapping each selected code to its index in the lab
 * drug array.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace TorroTec
{
    public class ProfileExporter
    {
        /// <summary>
        /// Column names of the grouped profile table; most reuse ProfileGenerator.ProfileSchema
        /// names, while Selected Abx, Excluded Abx and Edit are literals defined only here.
        /// </summary>
        public class GroupSchema
        {
            public static string Country { get; private set; } = ProfileGenerator.ProfileSchema.Country;
            public static string Lab { get; private set; } = ProfileGenerator.ProfileSchema.Lab;
            public static string Profile { get; private set; } = ProfileGenerator.ProfileSchema.Profile;
            public static string SelectedAbx { get; private set; } = "Selected Abx";
            public static string ExcludedAbx { get; private set; } = "Excluded Abx";
            public static string MaxNumTested { get; private set; } = ProfileGenerator.ProfileSchema.MaxNumTested;
            public static string Priority { get; private set; } = ProfileGenerator.ProfileSchema.Priority;
            public static string Include { get; private set; } = ProfileGenerator.ProfileSchema.Include;
            public static string Edit { get; private set; } = "Edit";
        }


        /// <summary>
        /// Only stores the table and directory; no file is read until SaveChangesToConfigFiles
        /// runs.
        /// </summary>
        public ProfileExporter(DataTable profileData_, string configDirectory_)
        {
            ProfileGroupingData = profileData_;
            ConfigDirectory = configDirectory_;
        }

        private DataTable ProfileGroupingData { get; set; }
        private string ConfigDirectory { get; set; }

        /// <summary>
        /// Returns how many config files were rewritten, counting only files that matched at least
        /// one included row, not the number of profile lines written.
        /// </summary>
        public int SaveChangesToConfigFiles()
        {
            var configFiles = Directory.GetFiles(ConfigDirectory, "LAB*").ToList();
            var numSaved = 0;
            configFiles.ForEach(fileName =>
            {
                // A row belongs to a file when Include is true and the file name ends with a dot
                // plus the row's Lab value, so a Lab value of XYZ picks a file such as LABabc.XYZ.
                var fileDataRows = ProfileGroupingData.Select().Where(r => 
                    DatabaseHelper.NullSafeBool(r[GroupSchema.Include]) && 
                    fileName.EndsWith(string.Format(".{0}", DatabaseHelper.NullSafeString(r[GroupSchema.Lab]))) &&
                    //Two profiles used to be created for this organism to cover two profiles in the output.
                    //However, the algorithm cannot handle dual entries, so they were removed before release. The reason was to allow
                    //Level 2 and 3 output to select a different profile than level 1 output. But now the algorithm collects the
                    //rows for this data and picks whichever level has a higher priority for these profiles
                    DatabaseHelper.NullSafeString(r[GroupSchema.Profile]) != "Stenotrophomonas maltophilia" &&
                    DatabaseHelper.NullSafeString(r[GroupSchema.Profile]) != "Enterococcus sp.");
                // fileDataRows is a deferred query, so Count() runs the filter once and the
                // foreach below runs it again.
                if (fileDataRows.Count() > 0)
                {
                    var labDrugs = ReadConfigAntibiotics(fileName);
                    var updatedProfiles = new Dictionary<string, string>();
                    foreach (var dr in fileDataRows)
                    {
                        var selectedAbxCodes = DatabaseHelper.NullSafeString(dr[GroupSchema.SelectedAbx]).Split(',').ToList();
                        var selectedAbx = string.Join(",", selectedAbxCodes);
                        var profileName = DatabaseHelper.NullSafeString(dr[GroupSchema.Profile]);
                        var updatedProfile = string.Join(" = ", profileName, selectedAbx);
                        // Profiles are keyed by name per file, so two included rows with the same
                        // lab and profile make Add throw an ArgumentException; that ends the whole
                        // save, and files already rewritten stay changed.
                        updatedProfiles.Add(profileName, updatedProfile);

                        // Two profiles also write their selection under a second name: a "Gram
                        // negative" row with AAA,BBB yields "Gram negative = AAA,BBB" and "Gram
                        // negative urine = AAA,BBB". A separate row already named "Gram negative
                        // urine" or "Gram positive urine" in the same file would make this Add
                        // throw.
                        switch (profileName)
                        {
                            case "Gram negative":
                                profileName = "Gram negative urine";
                                var updatedProfileGN = string.Join(" = ", profileName, selectedAbx);   
                                updatedProfiles.Add(profileName, updatedProfileGN);
                                break;
                            case "Staphylococcus sp.":
                                profileName = "Gram positive urine";
                                var updatedProfileGP = string.Join(" = ", profileName, selectedAbx);
                                updatedProfiles.Add(profileName, updatedProfileGP);
                                break;
                        }
                    }
                    ExportProfilesToConfig(fileName, updatedProfiles);
                    numSaved++;
                }
            });
            return numSaved;
        }

        /// <summary>
        /// Builds a nested map: the outer key is the file name text after "LAB" without extension,
        /// the inner key is the extension without its dot, and the value is that file's
        /// code-to-Drug map. Both outer levels compare keys case-insensitively.
        /// </summary>
        public static Dictionary<string, Dictionary<string, Dictionary<string, Drug>>> ReadAllAvailableConfigDrugs(string configDirectory, string singleLabCode = "", string singleCountryCode = "")
        {
            // Not anchored at the start and case-insensitive, it requires "LAB", three characters,
            // a dot and a non-empty extension, so LABabc.xyz matches while LABab.xyz does not.
            Regex labFileRegex = new Regex("LAB...\\..+$", RegexOptions.IgnoreCase);
            List<string> config_files;
            if (string.IsNullOrWhiteSpace(singleLabCode) && string.IsNullOrWhiteSpace(singleCountryCode))
            {
                config_files = Directory.GetFiles(configDirectory, "LAB*").Where(fileName => labFileRegex.IsMatch(fileName)).ToList();
            }
            else 
            {
                // A non-blank value in either argument selects this single-file path. The path is
                // built by plain concatenation, so configDirectory must end with a directory
                // separator. The file's existence is not checked before ReadConfigAntibiotics
                // opens it.
                var configFile = $"{configDirectory}LAB{singleCountryCode}.{singleLabCode}";
                config_files = new List<string>(new string[] {configFile});
            }

            var configDrugs = new Dictionary<string, Dictionary<string, Dictionary<string, Drug>>>(StringComparer.InvariantCultureIgnoreCase);
            foreach (var labFile in config_files)
            {
                // For LABabc.xyz, labCode becomes "abc" and countryCode "xyz".
                var labCode = Path.GetFileNameWithoutExtension(labFile).Substring(3);
                var countryCode = Path.GetExtension(labFile).Substring(1);
                var labDrugs = ProfileExporter.ReadConfigAntibiotics(labFile);

                if (configDrugs.ContainsKey(labCode))
                {
                    // A second file whose two parts differ only in letter case would make this Add
                    // throw, because the keys compare case-insensitively.
                    configDrugs[labCode].Add(countryCode, labDrugs);
                }
                else
                {
                    var labValue = new Dictionary<string, Dictionary<string, Drug>>(StringComparer.InvariantCultureIgnoreCase)
                        {{countryCode, labDrugs}};
                    configDrugs.Add(labCode, labValue);
                }
            }
            return configDrugs;
        }

        /// <summary>
        /// Reads only the [Antibiotics] section, from the line after that exact header up to the
        /// next blank or whitespace-only line. The untrimmed first field becomes both the key and
        /// DrugCodeComplete, and the trimmed second field fills all three name properties.
        /// </summary>
        private static Dictionary<string, Drug> ReadConfigAntibiotics(string configFile)
        {
            var labDrugs = new Dictionary<string, Drug>();
            using (StreamReader sr = new StreamReader(configFile))
            {
                while (!sr.EndOfStream)
                {
                    var lineText = sr.ReadLine();
                    if (lineText == "[Antibiotics]")
                    {
                        var line = sr.ReadLine();
                        while (!sr.EndOfStream && !string.IsNullOrWhiteSpace(line))
                        {
                            string[] abxInfo = line.Split(',');
                            // Lines without exactly four or five comma-separated fields are
                            // skipped without notice.
                            if (abxInfo.Count() == 4 || abxInfo.Count() == 5)
                            {
                                var code = abxInfo[0];
                                var comboIndex = abxInfo[1].Trim();
                                // Codes compare case-sensitively; on a duplicate a message box is
                                // shown, the first definition is kept and reading continues.
                                if (labDrugs.ContainsKey(code))
                                {
                                    MessageBox.Show($"Lab file contains duplicate Abx definition for {code}{Environment.NewLine}{configFile}");
                                }
                                else
                                {
                                    var abx = new Drug();
                                    abx.Initialize();
                                    abx.DrugCodeComplete = code;
                                    abx.DrugNameCompleteEnglish = comboIndex;
                                    abx.DrugNameComplete = comboIndex;
                                    abx.DrugName = comboIndex;
                                    labDrugs.Add(code, abx);
                                }
                            }
                            line = sr.ReadLine();
                        }
                    }
                }
            }
            return labDrugs;
        }

        /// <summary>
        /// Rewrites configFile from a full in-memory copy of its lines, so the file is untouched
        /// until writing starts. Matched entries are removed from newProfiles, which is the
        /// caller's dictionary, and whatever remains is added when the section ends.
        /// </summary>
        private static void ExportProfilesToConfig(string configFile, Dictionary<string, string> newProfiles)
        {
            var orig_config_file = new List<string>();
            using (StreamReader sr = new StreamReader(configFile))
            {
                while (!sr.EndOfStream)
                {
                    orig_config_file.Add(sr.ReadLine());
                }
            }

            var updated_config_file = new List<string>();
            var on_profile_section = false;
            foreach (var line in orig_config_file)
            {
                // Lines are compared whole and exactly, so a header with trailing spaces is
                // treated as an ordinary line and its section is never entered. A file without the
                // header gets no profiles written.
                switch (line)
                {
                    case "[Antibiotic Profiles]":
                        updated_config_file.Add(line);
                        on_profile_section = true;
                        break;
                    // Only an empty line ends the profile section. Profiles not already in the
                    // file are added at that point, before the blank line, or at the end of the
                    // file if no blank line follows the section.
                    case "":
                        if (on_profile_section)
                        {
                            newProfiles.ToList().ForEach(np => updated_config_file.Add(np.Value));
                            on_profile_section = false;
                        }
                        updated_config_file.Add(line);
                        break;
                    default:
                        if (on_profile_section)
                        {
                            // The name is the trimmed text before the first "=", so "Gram negative
                            // = AAA,BBB" is looked up as "Gram negative" and replaced by the new
                            // line. Profiles with no new entry are copied unchanged.
                            var profileName = line.Split('=')[0].Trim();
                            if (newProfiles.ContainsKey(profileName))
                            {
                                updated_config_file.Add(newProfiles[profileName]);
                                newProfiles.Remove(profileName); //so that any items left over at the end of the processing need to be added
                            }
                            else
                            {
                                updated_config_file.Add(line);
                            }
                        }
                        else
                        {
                            updated_config_file.Add(line);
                        }
                        break;
                }
            }

            // Reached when the file ends inside the profile section with no blank line after it,
            // so leftover new profiles go at the very end.
            if (on_profile_section)
            {
                newProfiles.ToList().ForEach(np => updated_config_file.Add(np.Value));
            }

            //Write back to file
            using (StreamWriter sw = new StreamWriter(configFile))
            {
                // WriteLine ends every line with the platform newline, including the last,
                // whatever line endings the file had before.
                foreach (var line in updated_config_file)
                {
                    sw.WriteLine(line);
                }
            }
        }

        /// <summary>
        /// Uses the arrays 1-based: index 0 of profileNames and labDrugs, and row and column 0 of
        /// profileDrugs, are never read or written here. Rows whose Profile does not exactly match
        /// one of profileNames[1..numDefaultProfiles] are skipped, and the first matching index
        /// wins.
        /// </summary>
        public static void UpdateCurrentInstance(DataTable newProfileData, string[] profileNames, int numDefaultProfiles, 
                                                 Drug[] labDrugs,
                                                 ref int[,] profileDrugs, ref int[] numProfileDrugsPrimary, ref int[] numProfileDrugsTotal)
        {
            foreach (var dr in newProfileData.Rows)
            {
                var profileInc = DatabaseHelper.NullSafeBool(((DataRow)dr)[ProfileExporter.GroupSchema.Include]);
                if (profileInc)
                {
                    var profileIndex = 0;
                    for (int p = 1; p <= numDefaultProfiles; p++)
                    {
                        if ((profileNames[p] ?? "") == (DatabaseHelper.NullSafeString(((DataRow)dr)[ProfileExporter.GroupSchema.Profile]) ?? ""))
                        {
                            profileIndex = p;
                            break;
                        }
                    }

                    if (profileIndex > 0)
                    {
                        var selectedAbxCodes = DatabaseHelper.NullSafeString(((DataRow)dr)[ProfileExporter.GroupSchema.SelectedAbx]).Split(',').ToList();
                        var primaryDrugsCount = 0;
                        var profileCounter = 0; //assume updated selectedAbx contains the same number of codes as original
                        //validate that the profile Index has drugs configured for it
                        for (int dr_drug = 1; dr_drug <= (labDrugs.Length - 1); dr_drug++)
                        {
                            // Fills slots 1 to labDrugs.Length-1 in order. Example: codes A,X,B
                            // and labDrugs [_,A,B,C]: slot 1 gets 1 (A), slot 2 skips X and gets 2
                            // (B), slot 3 finds no codes left (2+1 is not below 3) and gets 0, so
                            // both counts become 2.
                            if (dr_drug <= selectedAbxCodes.Count && (primaryDrugsCount + profileCounter) < selectedAbxCodes.Count)
                            {
                                var durgFound = false;
                                // Cleared first, so a slot for which no remaining code matches
                                // stays 0.
                                profileDrugs[profileIndex, dr_drug] = 0;
                                // Skips selected codes that are not among the lab drugs, stopping
                                // at the end of selectedAbxCodes if no remaining code matches.
                                do
                                {
                                    for (int lab_drug = 1; lab_drug <= (labDrugs.Length - 1); lab_drug++)
                                    {
                                        if ((labDrugs[lab_drug].DrugCodeComplete ?? "") == (selectedAbxCodes[primaryDrugsCount + profileCounter] ?? ""))
                                        {
                                            durgFound = true;
                                            profileDrugs[profileIndex, dr_drug] = lab_drug;
                                            primaryDrugsCount++;
                                            break;
                                        }
                                    }
                                    if (!durgFound)
                                    {
                                        //could be a secondary Drug, try next one
                                        profileCounter++;
                                    }
                                } while (!durgFound && (primaryDrugsCount + profileCounter) < selectedAbxCodes.Count);
                            }
                            else
                            {
                                profileDrugs[profileIndex, dr_drug] = 0;
                            }
                        }
                        // Primary and total counts are both set to the number of matched codes;
                        // skipped codes are not counted in either.
                        numProfileDrugsPrimary[profileIndex] = primaryDrugsCount;
                        numProfileDrugsTotal[profileIndex] = primaryDrugsCount;
                    }
                }
            }
        }
    }
}
