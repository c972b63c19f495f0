/*
 * Reads a laboratory's line-based configuration file into the shared Globals state that the import
 * and export routines work from. Each non-blank line is split at its first equals sign into a key
 * and a value. A parenthesised specification after the key can carry field-definition parts or an
 * antibiotic code, and bracketed headers choose the section that unrecognised lines fall into.
 * Recognised keys fill settings, code arrays held in fields of this partial class, and the
 * antibiotic and field tables, while code-list and code-dictionary lines are copied to a temporary
 * file of valid entries. Once the whole file is read, its version value decides whether the
 * configuration is finished, upgraded and saved, or rejected.
 */
using Microsoft.VisualBasic;
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TorroTec;


namespace BacLink
{
    internal static partial class ImportRoutines
    {
        /// <summary>
        /// Returns true in three cases: a version "B" file loads without cancellation, a version
        /// "A" file is upgraded and saved, or a version-and-lab-name read completes. Every other
        /// path returns false, including caught errors. With GetVersionAndLabName set, the upgrade
        /// prompt and the finishing step are skipped, and reading stops as soon as both the version
        /// line and the laboratory name line have been seen. NoMessages suppresses the message
        /// boxes and the upgrade prompts. CallingArea is only passed on to FinishConfiguration.
        /// </summary>
        public static bool ReadBaclinkConfigurationFile(ref bool NoMessages, ref bool GetVersionAndLabName, string CallingArea = "")
        {
            int p;
            int z;
            string s_tmpString = string.Empty;
            string s_fieldNumber = string.Empty;
            string keyword = string.Empty;
            string s_configString = string.Empty;
            string[] paramArray;
            int i;
            int j;
            int k;
            int n;
            int t = 0;
            int v = 0;
            string[] s_parsedLine = Array.Empty<string>();
            string[] templateArray;
            string s_configFilePath = string.Empty;
            string s_configFileName = string.Empty;
            string s_dictFile = string.Empty;
            bool s_foundVersion = false;
            bool s_foundLabName = false;
            bool blnInputHasFields;
            string s_displayField = string.Empty;
            string s_exportField = string.Empty;
            int s_importDataNumberField = 0;
            int s_dbLength = 0;
            string s_dateFormat = string.Empty;
            bool blnDate = false;
            bool firstCriteriaFlag;

            try
            {
                // Clears the cancel flag first so that a value left from an earlier read cannot
                // make the version "B" branch report failure. The missing-name path below, or
                // FinishConfiguration, may raise it again.
                Globals.SystemCancelConversion = false;

                // Without a file name there is nothing to read, so the cancel flag is raised.
                // InitializeConfiguration runs on this exit and the next one, as it also does
                // before parsing, so the caller is left in the same starting state that a fresh
                // read begins from.
                if (string.IsNullOrEmpty(Globals.BaclinkConfig.ConfigurationFileName))
                {
                    Globals.SystemCancelConversion = true;
                    InitializeConfiguration();
                    return false;
                }

                {
                    bool exists = false;
                    bool returnValue = true;
                    // FileExists takes the folder and the file name separately, plus two flags by
                    // reference, and only its return value is used here. A missing file reports
                    // the full path and a not-found message in interactive mode, while batch mode
                    // fails without a message.
                    if (!modDatabaseRoutines.FileExists(Globals.BaclinkConfig.ConfigurationFilePath, Globals.BaclinkConfig.ConfigurationFileName, ref exists, ref returnValue))
                    {
                        if (!Globals.BatchMode)
                            Interaction.MsgBox(Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName + "\r\r" + TorroTec.TorroTec_Resources.Resources.TheFileWasNotFound, MsgBoxStyle.OkOnly, null);
                        InitializeConfiguration();
                        return false;
                    }
                }

                // The upgrade check runs only when a user can answer it: not batch mode, messages
                // allowed, and a full read rather than a version-only read. The encodings are
                // derived from the CountryCode already held in Globals, because this file's
                // Country code line has not been read yet.
                if (!Globals.BatchMode && !NoMessages && !GetVersionAndLabName && ConfigurationHelper.UpgradeRequired(Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName))
                {
                    using (var frm = new ConfigurationFileUpgrade(Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName,
                        MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode),
                        MainModule.WindowsSystemDefaultAnsiEncoding(Globals.BaclinkConfig.CountryCode)))
                    {
                        // Any dialog result other than OK returns false before
                        // InitializeConfiguration runs, so in that case the configuration already
                        // in Globals is left as it was. The main form found through OpenForms is
                        // the parent, and FirstOrDefault yields null when no such form is open.
                        if (FormHelper.ShowModalChild(Application.OpenForms.OfType<BacLinkMainForm>().FirstOrDefault(), frm, false, FormStartPosition.CenterParent) != DialogResult.OK)
                            return false;
                    }
                }

                // Settings are reset before parsing because the loop below assigns only the keys
                // that appear in the file. The antibiotic counters t and v start at zero for the
                // same reason.
                InitializeConfiguration();

                // The StreamWriter(string) constructor overwrites an existing file, so every read
                // starts a fresh list of valid code entries. That file is what
                // SaveConfigurationFile receives in the version "A" branch. Both streams are
                // disposed when the block ends, including on the early break.
                using (StreamReader configFile = new StreamReader(Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName))
                using (StreamWriter tempFile = new StreamWriter(Globals.TemporaryFilesPath + Globals.ValidEntriesTempFile))
                {
                    // The flag makes DefineStandardImportFields run once, just before the first
                    // standard-field mapping is applied. If the file has no such lines, it never
                    // runs here.
                    firstCriteriaFlag = true;
                    while (!configFile.EndOfStream)
                    {
                        // EndOfStream is checked first, so ReadLine does not return null here.
                        // Trimming lets indented keys and headers be recognised, and the Left
                        // check for "[" below relies on it.
                        string s_configLine = configFile.ReadLine().Trim();

                        // Blank lines skip all parsing; their only effect is the empty line
                        // written in the else branch for code sections.
                        if (!string.IsNullOrWhiteSpace(s_configLine))
                        {
                            // The key is cleared on every line, so a line without an equals sign
                            // ends up with an empty key and reaches the default case.
                            // s_configString, by contrast, is only replaced on lines that contain
                            // an equals sign.
                            s_tmpString = string.Empty;

                            // Translation needed for OLD Error Checking area
                            s_configLine = s_configLine.Replace("Error Checking", "Code list");

                            // The Strings functions are 1-based and InStr returns 0 when the
                            // character is absent. The split happens at the first '=' only, so
                            // "Data file name = lab=2.txt" gives the key "Data file name" and the
                            // value "lab=2.txt". Element 0 of paramArray is never filled.
                            int equalsPosition = Strings.InStr(s_configLine, "=", CompareMethod.Binary);
                            paramArray = new string[3];
                            if (equalsPosition > 0)
                            {
                                paramArray[1] = Strings.Trim(Strings.Left(s_configLine, equalsPosition - 1));
                                paramArray[2] = Strings.Trim(Strings.Mid(s_configLine, equalsPosition + 1));

                                s_tmpString = paramArray[1];
                                s_configString = paramArray[2];
                            }
                            else
                            {
                                paramArray[1] = s_configLine;
                                paramArray[2] = string.Empty;
                            }

                            // Translation needed for OLD <None> (should really be NONE)
                            if (Strings.UCase(s_configString) == "NONE" || Strings.UCase(s_configString) == "<NONE>")
                                s_configString = string.Empty;

                            // For a header, the keyword is the uppercased text before any colon
                            // with "]" appended, so "[Code list: Sex]" becomes "[CODE LIST]".
                            // Without a colon the whole line is uppercased, so "[Export filter]"
                            // becomes "[EXPORT FILTER]".
                            if (Strings.Left(s_configLine, 1) == "[")
                            {
                                int p1 = Strings.InStr(s_configLine, ":", CompareMethod.Binary);
                                if (p1 != 0)
                                {
                                    keyword = Strings.UCase(Strings.Trim(Strings.Left(s_configLine, p1 - 1))) + "]";
                                }
                                else
                                {
                                    keyword = Strings.UCase(s_configLine);
                                }

                                // The keyword persists across lines until the next header, and any
                                // other header clears it so that later lines return to normal key
                                // and field handling. The header line itself continues through the
                                // key switch below, usually with an empty key.
                                switch (keyword)
                                {
                                    case "[CODE LIST]":
                                    case "[CODE DICTIONARY]":
                                    case "[EXPORT FILTER]":
                                        break;
                                    default:
                                        keyword = string.Empty;
                                        break;
                                }
                            }
                            int startPos = 1;
                            // A parenthesised specification is looked for only in the key part, so
                            // parentheses inside the value are never parsed. For "Antibiotic
                            // result (AMP10-DISK) = AMP_ND10", the specification becomes
                            // "AMP10-DISK" and the key becomes "Antibiotic result".
                            p = SmartInstr(startPos, s_tmpString, "(");
                            blnInputHasFields = false;
                            if (p != 0)
                            {
                                int startPos2 = 1;
                                string subText = ")";
                                z = SmartInstr(startPos2, s_tmpString, subText);
                                // s_fieldNumber is updated only when a closing parenthesis follows
                                // the opening one. Mid with a length of z - p - 1 excludes both
                                // parentheses, and the result is uppercased, so later comparisons
                                // against "DISK", "DATE" or "TEXT" are effectively
                                // case-insensitive.
                                if (z != 0 && p < z)
                                {
                                    s_fieldNumber = Strings.Trim(Strings.UCase(Strings.Mid(s_tmpString, p + 1, z - p - 1)));
                                }
                                // Because p is 1-based, Substring(0, p - 1) keeps exactly the
                                // characters before the "(". Trailing spaces are trimmed and
                                // Unquote strips surrounding quotes from the key.
                                s_tmpString = s_tmpString.Substring(0, p - 1).Trim().Unquote();
                            }
                            else
                            {
                                // With no parenthesis the specification is empty, so the split
                                // below yields no parts, and an antibiotic result line sets no
                                // code or potency.
                                s_fieldNumber = string.Empty;
                            }

                            int x_UBound = 0;
                            // The specification is split on commas into s_parsedLine. The
                            // field-definition code reads the parts from index 1 as name, type,
                            // length or date format, display flag and export flag. An upper bound
                            // of 3 is the three-part form, such as "(AGE, TEXT, 3)", and 5 is the
                            // form with explicit display and export flags.
                            Misc.ParseDelimitedLine(s_fieldNumber, ",", true, ref x_UBound, ref s_parsedLine, 0, true);

                            // The NONE check above runs before Unquote, so a quoted "NONE" is not
                            // cleared and stays as the literal text NONE.
                            s_configString = s_configString.Unquote();
                            // Keys are matched without regard to case, so "laboratory name" and
                            // "LABORATORY NAME" select the same case. Repeating a key overwrites
                            // the earlier value, except for the guideline code lists, which
                            // append, and the antibiotic lines, which add entries.
                            string s_keyName = s_tmpString.ToUpperInvariant();
                            switch (s_keyName)
                            {
                                case "BACLINK VERSION":
                                    // The version is uppercased, so "a" selects the same branch as
                                    // "A" at the end. Both found flags feed only the early exit
                                    // used by version-and-lab-name reads.
                                    Globals.BaclinkConfig.Version = Strings.UCase(s_configString);
                                    s_foundVersion = true;
                                    break;

                                case "SUPPLEMENTAL DATA FIELD LIST":
                                    Globals.BaclinkConfig.SupplementalDataFieldList = s_configString;
                                    break;

                                case "LABORATORY NAME":
                                    Globals.BaclinkConfig.LaboratoryName = s_configString;
                                    s_foundLabName = true;
                                    break;

                                case "LABORATORY CODE":
                                    // Left truncates to ten characters, so "HOSPITAL-LAB-01" is
                                    // stored as "HOSPITAL-L" before upper-casing, and shorter
                                    // values pass through whole. The country code below is cut to
                                    // three characters in the same way.
                                    Globals.BaclinkConfig.LaboratoryCode = modDatabaseRoutines.SmartUpperCase(Strings.Left(s_configString, 10));
                                    break;

                                case "COUNTRY CODE":
                                    Globals.BaclinkConfig.CountryCode = modDatabaseRoutines.SmartUpperCase(Strings.Left(s_configString, 3));
                                    break;

                                case "NHSN LABORATORY":
                                    // Only "YES", in any case, gives true. Any other value, empty
                                    // included, gives false.
                                    Globals.BaclinkConfig.NhsnLaboratory = Strings.UCase(s_configString) == "YES";
                                    break;

                                case "SPECIMEN DATE FORMAT":
                                    bool isSpecimenDateFormat = true;
                                    // The same parser handles both dates; the flag is true only
                                    // for the specimen date format and false for the birth date
                                    // format.
                                    DefineDateFormat(s_configString, ref Globals.BaclinkConfig.SpecimenDate, isSpecimenDateFormat);
                                    break;

                                case "DATE OF BIRTH FORMAT":
                                    bool isSpecimenDateFormat2 = false;
                                    DefineDateFormat(s_configString, ref Globals.BaclinkConfig.BirthDate, isSpecimenDateFormat2);
                                    break;

                                case "MALE CODE":
                                    // Each sex code list is stored twice: as the raw text in the
                                    // configuration and, split on commas, in an array field of
                                    // this partial class that other ImportRoutines members share.
                                    // The integer passed by reference receives the split count and
                                    // is not read afterwards.
                                    Globals.BaclinkConfig.MaleCodes = s_configString;
                                    n = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.MaleCodes, ",", false, ref n, ref s_maleCodes, 0, true);
                                    break;

                                case "FEMALE CODE":
                                    Globals.BaclinkConfig.FemaleCodes = s_configString;
                                    j = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.FemaleCodes, ",", false, ref j, ref s_femaleCodes, 0, true);
                                    break;

                                case "OTHER SEX CODES":
                                    Globals.BaclinkConfig.OtherSexCodes = s_configString;
                                    k = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.OtherSexCodes, ",", false, ref k, ref s_otherSexCodes, 0, true);
                                    break;

                                case "UNKNOWN SEX CODES":
                                    Globals.BaclinkConfig.UnknownSexCodes = s_configString;
                                    j = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.UnknownSexCodes, ",", false, ref j, ref s_unknownSexCodes, 0, true);
                                    break;

                                case "IGNORED SEX CODES":
                                    Globals.BaclinkConfig.IgnoredSexCodes = s_configString;
                                    j = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.IgnoredSexCodes, ",", false, ref j, ref s_ignoredSexCodes, 0, true);
                                    break;

                                case "ANTIBIOTIC RESULTS":
                                    // Any value other than "NO", in any case and including an
                                    // empty value, marks the import file as carrying antibiotic
                                    // results.
                                    if ((Strings.UCase(s_configString) ?? "") == "NO")
                                    {
                                        Globals.BaclinkConfig.ImportFile.HasAntibioticResults = false;
                                    }
                                    else
                                    {
                                        Globals.BaclinkConfig.ImportFile.HasAntibioticResults = true;
                                    }
                                    break;

                                case "ANTIBIOTIC GUIDELINES":
                                    Globals.BaclinkConfig.ImportFile.TestGuidelines = System.Convert.ToString(s_configString).ToUpperInvariant();
                                    break;

                                case "ANTIBIOTIC SUSCEPTIBILITY TEST METHODS":
                                case "ANTIBIOTIC TEST METHODS":
                                    // The uppercased value is split on commas, and each token from
                                    // index 1 onward is compared with the English method name and
                                    // with the localised resource name. A match sets flag 0 for
                                    // disk, 1 for MIC or 2 for Etest. Unrecognised tokens are
                                    // ignored, and this case never clears a flag.
                                    templateArray = new string[4];
                                    {
                                        string param = s_configString.ToUpperInvariant();
                                        int updatedUBound = 0;
                                        Misc.ParseDelimitedLine(param, ",", false, ref updatedUBound, ref templateArray, 3, true);
                                    }

                                    int templateArrayUBound = templateArray.GetUpperBound(0);
                                    for (i = 1; i <= templateArrayUBound; i++)
                                    {
                                        string s_testMethod = templateArray[i].ToUpperInvariant() ?? "";
                                        if (s_testMethod == "DISK" || s_testMethod == (TorroTec.TorroTec_Resources.Resources.Disk.ToUpperInvariant() ?? ""))
                                        {
                                            Globals.BaclinkConfig.ImportFile.MethodTested[0] = true;
                                        }
                                        else if (s_testMethod == "MIC" || s_testMethod == (TorroTec.TorroTec_Resources.Resources.MIC.ToUpperInvariant() ?? ""))
                                        {
                                            Globals.BaclinkConfig.ImportFile.MethodTested[1] = true;
                                        }
                                        else if (s_testMethod == "ETEST" || s_testMethod == (TorroTec.TorroTec_Resources.Resources.Etest.ToUpperInvariant() ?? ""))
                                        {
                                            Globals.BaclinkConfig.ImportFile.MethodTested[2] = true;
                                        }
                                    }
                                    // Counts the methods that are set and records the index of the
                                    // last one; Convert.ToInt32 turns each flag into 1 or 0. With
                                    // "MIC" alone the count is 1 and the single method is 1. With
                                    // "DISK, MIC" the count is 2, so the check below puts the
                                    // single method back to -1. Antibiotic result lines read both
                                    // values.
                                    s_numTestMethods = 0;
                                    s_singleTestMethod = -1;

                                    for (i = 0; i <= 2; i++)
                                    {
                                        s_numTestMethods = s_numTestMethods + System.Math.Abs(System.Convert.ToInt32(Globals.BaclinkConfig.ImportFile.MethodTested[i]));
                                        if (Globals.BaclinkConfig.ImportFile.MethodTested[i])
                                        {
                                            s_singleTestMethod = i;
                                        }
                                    }
                                    if (s_numTestMethods != 1)
                                        s_singleTestMethod = -1;

                                    break;

                                case "MULTIPLE TEST METHODS PER LINE":
                                    // Only "YES" enables multiple methods per line; anything else,
                                    // empty included, disables it.
                                    if ((s_configString.ToUpperInvariant() ?? "") == "YES")
                                    {
                                        Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine = true;
                                    }
                                    else
                                    {
                                        Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine = false;
                                    }
                                    break;

                                case "DISK DIFFUSION CODES":
                                    // The test-method code lists follow the same pattern as the
                                    // sex codes: the raw text is kept in the configuration, and
                                    // the comma-split array goes into a field of this class.
                                    // x_UBound is reused as a throwaway counter.
                                    Globals.BaclinkConfig.DiskCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.DiskCodes, ",", false, ref x_UBound, ref s_diskCodes, 0, true);
                                    break;

                                case "MIC CODES":
                                    Globals.BaclinkConfig.MicCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.MicCodes, ",", false, ref x_UBound, ref s_micCodes, 0, true);
                                    break;

                                case "E-TEST CODES":
                                case "ETEST CODES":
                                    Globals.BaclinkConfig.ETestCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.ETestCodes, ",", false, ref x_UBound, ref s_etestCodes, 0, true);
                                    break;

                                case "IGNORED TEST METHODS":
                                    Globals.BaclinkConfig.IgnoredTestMethods = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.IgnoredTestMethods, ",", false, ref x_UBound, ref s_ignoredTestMethods, 0, true);
                                    break;

                                case "RESISTANT CODE":
                                    // The interpretation code lists (resistant, intermediate,
                                    // susceptible, dose-dependent, non-susceptible, wild type and
                                    // non-wild type) each keep their raw text and a split array in
                                    // the same way.
                                    Globals.BaclinkConfig.ResistantCodes = s_configString;
                                    j = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.ResistantCodes, ",", false, ref j, ref s_resistantCodes, 0, true);
                                    break;

                                case "INTERMEDIATE CODE":
                                    Globals.BaclinkConfig.IntermediateCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.IntermediateCodes, ",", false, ref x_UBound, ref s_intermediateCodes, 0, true);
                                    break;

                                case "SUSCEPTIBLE CODE":
                                    Globals.BaclinkConfig.SusceptibleCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.SusceptibleCodes, ",", false, ref x_UBound, ref s_susceptibleCodes, 0, true);
                                    break;

                                case "IGNORED INTERPRETATION CODES":
                                    Globals.BaclinkConfig.IgnoredInterpretationCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.IgnoredInterpretationCodes, ",", false, ref x_UBound, ref s_ignoredInterpretationCodes, 0, true);
                                    break;

                                case "SUSCEPTIBLE DOSE DEPENDENT CODE":
                                    Globals.BaclinkConfig.SusceptibleDoseDependentCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.SusceptibleDoseDependentCodes, ",", false, ref x_UBound, ref s_susceptibleDoseDependentCodes, 0, true);
                                    break;

                                case "NON-SUSCEPTIBLE CODE":
                                    Globals.BaclinkConfig.NonSusceptibleCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.NonSusceptibleCodes, ",", false, ref x_UBound, ref s_nonSusceptibleCodes, 0, true);
                                    break;

                                case "WILD TYPE CODE":
                                    Globals.BaclinkConfig.WildTypeCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.WildTypeCodes, ",", false, ref x_UBound, ref s_wildTypeCodes, 0, true);
                                    break;

                                case "NON-WILD TYPE CODE":
                                    Globals.BaclinkConfig.NonWildTypeCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.NonWildTypeCodes, ",", false, ref x_UBound, ref s_nonWildTypeCodes, 0, true);
                                    break;

                                case "BETA-LACTAMASE POSITIVE":
                                    // The beta-lactamase positive, negative and ignored code lists
                                    // use the same raw-text and split-array pattern.
                                    Globals.BaclinkConfig.BetaPositiveCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.BetaPositiveCodes, ",", false, ref x_UBound, ref s_betaPositiveCodes, 0, true);
                                    break;

                                case "BETA-LACTAMASE NEGATIVE":
                                    Globals.BaclinkConfig.BetaNegativeCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.BetaNegativeCodes, ",", false, ref x_UBound, ref s_betaNegativeCodes, 0, true);
                                    break;

                                case "IGNORED BETA-LACTAMASE CODES":
                                    Globals.BaclinkConfig.IgnoredBetaLactamaseCodes = s_configString;
                                    x_UBound = 0;
                                    Misc.ParseDelimitedLine(Globals.BaclinkConfig.IgnoredBetaLactamaseCodes, ",", false, ref x_UBound, ref s_ignoredBetaLactamaseCodes, 0, true);
                                    break;

                                case "DISK 0 EQUALS 6 MM":
                                    // Only "YES" makes a zero disk value count as six millimetres;
                                    // any other value turns it off.
                                    if ((s_configString.ToUpperInvariant() ?? "") == "YES")
                                    {
                                        Globals.BaclinkConfig.DiskZeroIsSixMM = true;
                                    }
                                    else
                                    {
                                        Globals.BaclinkConfig.DiskZeroIsSixMM = false;
                                    }
                                    break;

                                case "DICTIONARY FILE ORIGIN":
                                    Globals.BaclinkConfig.DictionaryFileOrigin = s_configString;
                                    break;

                                case "DICTIONARY FILE CODEPAGE":
                                    // The code page is read as an integer using invariant-culture
                                    // parsing.
                                    Globals.BaclinkConfig.DictionaryFileCodePage = s_configString.ToInvariantInt();
                                    break;

                                case "WARD DICTIONARY":
                                case "LOCATION DICTIONARY":
                                    // Ward and Location share this case and both fill the location
                                    // dictionary. ExtractFileNamePath separates the value into
                                    // folder and file name, taking the configuration folder by
                                    // reference as well. FindTextCodeFields then receives
                                    // s_dictFile as that call left it and fills the dictionary
                                    // entry.
                                    s_dictFile = s_configString;
                                    modDatabaseRoutines.ExtractFileNamePath(ref s_dictFile, ref s_configFilePath, ref s_configFileName, ref Globals.BaclinkConfig.ConfigurationFilePath);
                                    Globals.BaclinkConfig.LocationDictionary.DictFieldName = CommonFields.Location.Ward;
                                    Globals.BaclinkConfig.LocationDictionary.DictListType = "FILE";
                                    Globals.BaclinkConfig.LocationDictionary.DictFileName = s_configFileName;
                                    Globals.BaclinkConfig.LocationDictionary.DictFilePath = s_configFilePath;
                                    FindTextCodeFields(s_dictFile, ref Globals.BaclinkConfig.LocationDictionary);
                                    break;

                                case "SPECIMEN DICTIONARY":
                                    s_dictFile = s_configString;
                                    modDatabaseRoutines.ExtractFileNamePath(ref s_dictFile, ref s_configFilePath, ref s_configFileName, ref Globals.BaclinkConfig.ConfigurationFilePath);
                                    Globals.BaclinkConfig.SpecimenDictionary.DictFieldName = CommonFields.Specimen.SpecimenType;
                                    Globals.BaclinkConfig.SpecimenDictionary.DictListType = "FILE";
                                    Globals.BaclinkConfig.SpecimenDictionary.DictFileName = s_configFileName;
                                    Globals.BaclinkConfig.SpecimenDictionary.DictFilePath = s_configFilePath;
                                    FindTextCodeFields(s_dictFile, ref Globals.BaclinkConfig.SpecimenDictionary);
                                    break;

                                case "ORGANISM DICTIONARY":
                                    s_dictFile = s_configString;
                                    modDatabaseRoutines.ExtractFileNamePath(ref s_dictFile, ref s_configFilePath, ref s_configFileName, ref Globals.BaclinkConfig.ConfigurationFilePath);
                                    Globals.BaclinkConfig.OrganismDictionary.DictFieldName = CommonFields.Microbiology.Organism;
                                    Globals.BaclinkConfig.OrganismDictionary.DictListType = "FILE";
                                    Globals.BaclinkConfig.OrganismDictionary.DictFileName = s_configFileName;
                                    Globals.BaclinkConfig.OrganismDictionary.DictFilePath = s_configFilePath;
                                    FindTextCodeFields(s_dictFile, ref Globals.BaclinkConfig.OrganismDictionary);
                                    break;

                                case "ANTIBIOTIC DICTIONARY":
                                    s_dictFile = s_configString;
                                    modDatabaseRoutines.ExtractFileNamePath(ref s_dictFile, ref s_configFilePath, ref s_configFileName, ref Globals.BaclinkConfig.ConfigurationFilePath);
                                    // Unlike the other dictionaries, the antibiotic dictionary
                                    // uses the literal field name "ANTIBIOTIC" rather than a
                                    // CommonFields constant.
                                    Globals.BaclinkConfig.AntibioticDictionary.DictFieldName = "ANTIBIOTIC";
                                    Globals.BaclinkConfig.AntibioticDictionary.DictListType = "FILE";
                                    Globals.BaclinkConfig.AntibioticDictionary.DictFileName = s_configFileName;
                                    Globals.BaclinkConfig.AntibioticDictionary.DictFilePath = s_configFilePath;
                                    FindTextCodeFields(s_dictFile, ref Globals.BaclinkConfig.AntibioticDictionary);
                                    break;

                                case "DATA FILE FORMAT":
                                    Globals.BaclinkConfig.ImportFile.FileFormat = Strings.UCase(s_configString);
                                    // The format is uppercased and then normalised by
                                    // FixFileFormatName. The DATA FIELD DELIMITER and ANTIBIOTIC
                                    // RESULT cases read this value, so it affects them only when
                                    // this line comes earlier in the file.
                                    FixFileFormatName(ref Globals.BaclinkConfig.ImportFile.FileFormat);
                                    break;

                                case "DATA FILE LOCATION":
                                    Globals.BaclinkConfig.ImportFile.DataFileLocation = MainModule.FixPath(s_configString);
                                    break;

                                case "DATA FILE NAME":
                                case "DATA FILE NAME PATTERN":
                                    // Both the plain name key and the pattern key fill the same
                                    // setting, so whichever appears later wins.
                                    Globals.BaclinkConfig.ImportFile.DataFileName = s_configString;
                                    break;

                                case "DATA TABLE NAME":
                                    Globals.BaclinkConfig.ImportFile.DataTableName = s_configString;
                                    break;

                                case "EXCEL START COLUMN":
                                    Globals.BaclinkConfig.ImportFile.ExcelStartColumn = s_configString;
                                    break;

                                case "EXCEL START ROW":
                                    // The start row is read as an integer; the start column above
                                    // is kept as text.
                                    Globals.BaclinkConfig.ImportFile.ExcelStartRow = s_configString.ToInvariantInt();
                                    break;

                                case "DATA FILE ORIGIN":
                                    Globals.BaclinkConfig.ImportFile.FileOrigin = Strings.UCase(s_configString);
                                    break;

                                case "DATA FILE CODEPAGE":
                                    Globals.BaclinkConfig.ImportFile.CodePage = s_configString.ToInvariantInt();
                                    break;

                                case "OUTPUT FILE LOCATION":
                                    // The output location goes through the same FixPath as the
                                    // data file location.
                                    Globals.BaclinkConfig.ExportFile.DataFileLocation = MainModule.FixPath(s_configString);
                                    break;

                                case "OUTPUT FILE NAME":
                                    Globals.BaclinkConfig.ExportFile.DataFileName = s_configString;
                                    break;

                                case "DATA SINGLE LINES":
                                    if ((Strings.UCase(s_configString) ?? "") == "YES")
                                    {
                                        Globals.BaclinkConfig.ImportFile.SingleRows = true;
                                    }
                                    else
                                    {
                                        Globals.BaclinkConfig.ImportFile.SingleRows = false;
                                    }
                                    break;

                                case "DATA FIELD DELIMITER":
                                    // "TAB", in any case, becomes the tab character, and any other
                                    // value is used literally, for example ";". An empty value
                                    // gives an empty delimiter.
                                    if (Strings.UCase(s_configString) == "TAB")
                                    {
                                        Globals.BaclinkConfig.ImportFile.FieldDelimiter = "\t";
                                    }
                                    else
                                    {
                                        Globals.BaclinkConfig.ImportFile.FieldDelimiter = Convert.ToString(s_configString);
                                    }

                                    // For the Osiris format the delimiter is forced to "="
                                    // whatever was configured. This happens only if the Data file
                                    // format line was read before this one; otherwise the
                                    // configured delimiter stays.
                                    if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.Osiris ?? ""))
                                    {
                                        Globals.BaclinkConfig.ImportFile.FieldDelimiter = "=";
                                    }
                                    break;

                                case "DATA FILE HEADER":
                                    // Only "YES" marks the data file as having a header line.
                                    Globals.BaclinkConfig.ImportFile.Header = Strings.UCase(s_configString) == "YES";
                                    break;

                                case "ANTIBIOTIC SEQUENCE":
                                    // Only "VARIABLE", in any case, turns on variable antibiotic
                                    // sequence; any other value gives a fixed sequence.
                                    if ((Strings.UCase(s_configString) ?? "") == "VARIABLE")
                                    {
                                        Globals.BaclinkConfig.ImportFile.VariableSequence = true;
                                    }
                                    else
                                    {
                                        Globals.BaclinkConfig.ImportFile.VariableSequence = false;
                                    }
                                    break;

                                case "ANTIBIOTIC NAME":
                                    // t counts name lines across the whole file, so the first name
                                    // fills index 1 and this case never writes index 0. The array
                                    // grows only when t passes its upper bound: with an upper
                                    // bound of 2, the third name resizes it to length 4 so that
                                    // index 3 exists.
                                    t = t + 1;
                                    if (t > Information.UBound(Globals.ImportFileDrugs, 1))
                                    {
                                        Array.Resize(ref Globals.ImportFileDrugs, t + 1);
                                    }

                                    var localParamArray = Array.Empty<string>();
                                    int nameCount = 0;

                                    // The value can name up to three columns separated by the
                                    // multiple-field delimiter. The first three parts fill the
                                    // three name fields in order, and any further parts are
                                    // ignored.
                                    Misc.ParseDelimitedLine(s_configString, BacLinkConfigurationLibrary.MultipleFieldConfigurationFileDelimiter, true, ref nameCount, ref localParamArray, int.MaxValue, false);
                                    if (localParamArray.Length > 0)
                                    {
                                        Globals.ImportFileDrugs[t].DrugNameField = localParamArray[0];

                                        if (localParamArray.Length > 1)
                                        {
                                            Globals.ImportFileDrugs[t].DrugNameTwoField = localParamArray[1];

                                            if (localParamArray.Length > 2)
                                            {
                                                Globals.ImportFileDrugs[t].DrugNameThreeField = localParamArray[2];
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // An empty value clears the first name field for this
                                        // slot.
                                        Globals.ImportFileDrugs[t].DrugNameField = string.Empty;
                                    }

                                    break;

                                case "ANTIBIOTIC RESULT":
                                    {
                                        // v counts result lines and grows the array by one slot
                                        // when it passes the upper bound. The entry written,
                                        // however, is always the last element rather than index v.
                                        // A name line followed by its result line pairs up: name 1
                                        // makes the upper bound 1, and result 1 then writes index
                                        // 1. If two names come before two results, both results
                                        // write index 2.
                                        v = v + 1;
                                        if (v > Information.UBound(Globals.ImportFileDrugs, 1))
                                        {
                                            Array.Resize(ref Globals.ImportFileDrugs, Information.UBound(Globals.ImportFileDrugs, 1) + 1 + 1);
                                        }

                                        ref var item = ref Globals.ImportFileDrugs[Information.UBound(Globals.ImportFileDrugs, 1)];
                                        item.DrugResultField = s_configString;

                                        // A single configured test method wins. For the MICLIS
                                        // format the very first result line in the file is disk
                                        // (0) and every later one is MIC (1), because v counts
                                        // over the whole file. Otherwise -1 is stored. The
                                        // test-methods and format lines must come earlier for this
                                        // choice to see them.
                                        if (s_numTestMethods == 1)
                                        {
                                            item.DrugTestMethod = s_singleTestMethod;
                                        }
                                        else if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.MICLIS ?? ""))
                                        {
                                            if (v == 1)
                                            {
                                                item.DrugTestMethod = 0;
                                            }
                                            else
                                            {
                                                item.DrugTestMethod = 1;
                                            }
                                        }
                                        else
                                        {
                                            item.DrugTestMethod = -1;
                                        }

                                        // With no specification, no CALNEVIO code or potency is set
                                        // for this drug.
                                        if (string.IsNullOrEmpty(s_fieldNumber))
                                            break;

                                        // A hyphen in the specification separates the drug code
                                        // from a method suffix, so "GEN-MIC" gives the drug code
                                        // "GEN" and method 1, which overrides the choice above.
                                        // Only the first hyphen counts, and an unrecognised suffix
                                        // leaves the earlier method in place. The specification
                                        // was uppercased, so "gen-mic" behaves the same way.
                                        int b = Strings.InStr(s_fieldNumber, "-", CompareMethod.Binary);
                                        string s_mdro;
                                        if (b != 0)
                                        {
                                            s_mdro = Strings.Left(s_fieldNumber, b - 1);
                                            string s_drugResultTestMethod = Strings.Mid(s_fieldNumber, b + 1) ?? "";
                                            switch (s_drugResultTestMethod)
                                            {
                                                case "DISK":
                                                    item.DrugTestMethod = 0;
                                                    break;
                                                case "MIC":
                                                    item.DrugTestMethod = 1;
                                                    break;
                                                case "ETEST":
                                                    item.DrugTestMethod = 2;
                                                    break;
                                            }
                                        }
                                        else
                                        {
                                            s_mdro = s_fieldNumber;
                                        }
                                        // The first three characters are the CALNEVIO drug code and
                                        // the rest is the potency. For example, "AMP10" gives
                                        // "AMP" and "10", and "GEN" gives "GEN" with an empty
                                        // potency.
                                        item.DrugCalnevioCode = Strings.Left(s_mdro, 3);
                                        item.DrugCalnevioPotency = Strings.Mid(s_mdro, 4);
                                        break;
                                    }

                                case "ANTIBIOTIC MIC MODIFIER":
                                    // The MIC modifier and the interpretation field also go to the
                                    // last element, so they belong to the most recent name or
                                    // result line that created or filled it.
                                    Globals.ImportFileDrugs[Information.UBound(Globals.ImportFileDrugs, 1)].DrugMicModifierFieldName = s_configString;
                                    break;

                                case "ANTIBIOTIC INTERPRETATION":
                                    Globals.ImportFileDrugs[Information.UBound(Globals.ImportFileDrugs, 1)].DrugQualResultField = s_configString;
                                    break;

                                case "CLSI GUIDELINE CODES":
                                    int part_j = 0;
                                    var clsiCodes = Array.Empty<string>();
                                    // Each guideline code list is split on commas and appended to
                                    // its collection rather than replacing it, so two CLSI lines
                                    // contribute both sets of codes.
                                    Misc.ParseDelimitedLine(s_configString, ",", true, ref part_j, ref clsiCodes, int.MaxValue, false);
                                    foreach (var clsiCode in clsiCodes)
                                    {
                                        Globals.BaclinkConfig.CLSI_GuidelineCodes.Add(clsiCode);
                                    }
                                    break;

                                case "EUCAST GUIDELINE CODES":
                                    int part_k = 0;
                                    var eucastCodes = Array.Empty<string>();
                                    Misc.ParseDelimitedLine(s_configString, ",", true, ref part_k, ref eucastCodes, int.MaxValue, false);
                                    foreach (var code in eucastCodes)
                                    {
                                        Globals.BaclinkConfig.EUCAST_GuidelineCodes.Add(code);
                                    }
                                    break;

                                case "SFM GUIDELINE CODES":
                                    int part_l = 0;
                                    var sfmCodes = Array.Empty<string>();
                                    Misc.ParseDelimitedLine(s_configString, ",", true, ref part_l, ref sfmCodes, int.MaxValue, false);
                                    foreach (var sfmCode in sfmCodes)
                                    {
                                        Globals.BaclinkConfig.SFM_GuidelineCodes.Add(sfmCode);
                                    }
                                    break;

                                case "IGNORED GUIDELINE CODES":
                                    int part_m = 0;
                                    var ignoredCodes = Array.Empty<string>();
                                    Misc.ParseDelimitedLine(s_configString, ",", true, ref part_m, ref ignoredCodes, int.MaxValue, false);
                                    foreach (var ignoredCode in ignoredCodes)
                                    {
                                        Globals.BaclinkConfig.Ignored_GuidelineCodes.Add(ignoredCode);
                                    }
                                    break;

                                // These keys are accepted and discarded, so they never reach the
                                // field-definition handling in the default case.
                                case "OUTPUT TABLE NAME":
                                case "OUTPUT FILE FORMAT":
                                case "DISK 0 EQUALS NOT TESTED":
                                case "BETA-LACTAMASE CODE":
                                    break;

                                default:
                                    // The encoding property line is skipped in every section.
                                    if (s_keyName == (ConfigurationHelper.UTF8EncodingPropertyName.ToUpperInvariant() ?? ""))
                                        break;

                                    switch (keyword)
                                    {
                                        case "[CODE LIST]":
                                        case "[CODE DICTIONARY]":
                                            // Code list and code dictionary lines are copied
                                            // verbatim to the temporary file. This includes the
                                            // section header line itself, which usually has no
                                            // equals sign and so arrives here with an empty key,
                                            // and it includes lines whose "Error Checking" text
                                            // was rewritten above.
                                            tempFile.WriteLine(s_configLine);
                                            break;

                                        case "[EXPORT FILTER]":
                                            // The filter header line is dropped; each following
                                            // line in the section is handed by reference to
                                            // ReadMacroCriteria.
                                            if ((Strings.UCase(s_configLine) ?? "") == "[EXPORT FILTER]")
                                            {
                                                break;
                                            }

                                            ReadMacroCriteria(ref s_configLine);
                                            break;

                                        default:
                                            // Outside the special sections, a specification of 3
                                            // or 5 parts whose type is DATE or TEXT defines a new
                                            // field. A 3- or 5-part specification with any other
                                            // type, such as NUMBER, does nothing. Any other part
                                            // count, including a key with no parentheses, sets
                                            // blnDate and so selects the standard-field mapping
                                            // below.
                                            if (Information.UBound(s_parsedLine, 1) == 3 || Information.UBound(s_parsedLine, 1) == 5)
                                            {
                                                blnDate = false;
                                                switch (Strings.Trim(s_parsedLine[2]) ?? "")
                                                {
                                                    case "DATE":
                                                    case "TEXT":
                                                        blnInputHasFields = true;
                                                        break;
                                                }
                                            }
                                            else
                                            {
                                                blnInputHasFields = true;
                                                blnDate = true;
                                            }
                                            break;
                                    }
                                    break;
                            }

                            // Only the default branch above sets these flags, so a recognised key
                            // never reaches the field handling.
                            if (blnInputHasFields)
                            {
                                if (blnDate)
                                {
                                    if (firstCriteriaFlag)
                                    {
                                        DefineStandardImportFields();
                                        firstCriteriaFlag = false;
                                    }

                                    // Standard field names are matched without regard to case,
                                    // against the text before any parenthesis.
                                    string s_criteriaFieldName = Strings.UCase(s_tmpString ?? "");
                                    // Starting from zero means that an unmatched name, such as an
                                    // empty key from an unrelated header, assigns nothing. For
                                    // "Specimen date = SPEC_DT", the key uppercases to SPECIMEN
                                    // DATE and the specimen date field's local name becomes
                                    // "SPEC_DT".
                                    s_importDataNumberField = 0;

                                    if (s_criteriaFieldName == "COUNTRY")
                                        s_importDataNumberField = Globals.FieldNumber.Country;
                                    else if (s_criteriaFieldName == (CommonFields.Hidden.Laboratory ?? ""))
                                        s_importDataNumberField = Globals.FieldNumber.Laboratory;
                                    else if (s_criteriaFieldName == "LAST NAME")
                                        s_importDataNumberField = Globals.FieldNumber.LastName;
                                    else if (s_criteriaFieldName == "FIRST NAME")
                                        s_importDataNumberField = Globals.FieldNumber.FirstName;
                                    else if (s_criteriaFieldName == "FULL NAME")
                                        s_importDataNumberField = Globals.FieldNumber.FullName;
                                    else if (s_criteriaFieldName == "PATIENT NUMBER")
                                        s_importDataNumberField = Globals.FieldNumber.PatientNumber;
                                    else if (s_criteriaFieldName == "SPECIMEN NUMBER")
                                        s_importDataNumberField = Globals.FieldNumber.SpecimenNumber;
                                    else if (s_criteriaFieldName == (CommonFields.Origin.Sex ?? ""))
                                        s_importDataNumberField = Globals.FieldNumber.Sex;
                                    else if (s_criteriaFieldName == "DATE OF BIRTH")
                                        s_importDataNumberField = Globals.FieldNumber.DateOfBirth;
                                    else if (s_criteriaFieldName == (CommonFields.Origin.Age ?? ""))
                                        s_importDataNumberField = Globals.FieldNumber.Age;
                                    else if (s_criteriaFieldName == "LOCATION")
                                        s_importDataNumberField = Globals.FieldNumber.Location;
                                    else if (s_criteriaFieldName == (CommonFields.Location.Department ?? ""))
                                        s_importDataNumberField = Globals.FieldNumber.Department;
                                    else if (s_criteriaFieldName == "SPECIMEN DATE")
                                        s_importDataNumberField = Globals.FieldNumber.SpecimenDate;
                                    else if (s_criteriaFieldName == "SPECIMEN TYPE")
                                        s_importDataNumberField = Globals.FieldNumber.SpecimenType;
                                    else if (s_criteriaFieldName == (CommonFields.Microbiology.Organism ?? ""))
                                        s_importDataNumberField = Globals.FieldNumber.Organism;
                                    else if (s_criteriaFieldName == (CommonFields.Microbiology.Serotype ?? ""))
                                        s_importDataNumberField = Globals.FieldNumber.Serotype;
                                    else if (s_criteriaFieldName == "BETA-LACTAMASE")
                                        s_importDataNumberField = Globals.FieldNumber.BetaLactamase;
                                    else if (s_criteriaFieldName == (CommonFields.Other.Comment ?? ""))
                                        s_importDataNumberField = Globals.FieldNumber.Comment;
                                    else if (s_criteriaFieldName == (CommonFields.Hidden.Origin ?? ""))
                                        s_importDataNumberField = Globals.FieldNumber.Origin;
                                    else if (s_criteriaFieldName == "ANTIBIOTIC TEST METHOD")
                                        s_importDataNumberField = Globals.FieldNumber.TestMethod;
                                    else if (s_criteriaFieldName == "ANTIBIOTIC TEST GUIDELINE")
                                        s_importDataNumberField = Globals.FieldNumber.TestGuideline;

                                    if (s_importDataNumberField > 0)
                                    {
                                        // The value, which is the column name in the import file,
                                        // is stored on the matching predefined field entry.
                                        Globals.BacLinkFields[s_importDataNumberField].ImportField.LocalFieldName = s_configString;
                                    }
                                }
                                else
                                {
                                    // A user-defined field is appended as one new element, and
                                    // every assignment below targets that last element.
                                    Array.Resize(ref Globals.BacLinkFields, Globals.BacLinkFields.GetUpperBound(0) + 1 + 1);

                                    string s_criteriaFieldName = Strings.Trim(s_parsedLine[1]);
                                    string s_dbType = Strings.Trim(s_parsedLine[2]);

                                    // A DATE field takes its date format from part 3 and a fixed
                                    // length of 8. For other types, part 3 is the length, and a
                                    // value that is not a number or is not positive falls back to
                                    // 10: "(NOTES, TEXT, 0)" gives 10, while "(NOTES, TEXT, 40)"
                                    // gives 40.
                                    if ((s_dbType ?? "") == "DATE")
                                    {
                                        s_dateFormat = s_parsedLine[3];
                                        s_dbLength = 8;
                                    }
                                    else if (!NumericExtensions.TryToInvariantInt(s_parsedLine[3], ref s_dbLength) || s_dbLength <= 0)
                                    {
                                        s_dbLength = 10;
                                    }

                                    int s_parsedUBound = Information.UBound(s_parsedLine, 1);
                                    // The three-part form is resized to six elements so that
                                    // indices 4 and 5 exist, and its display and export defaults
                                    // are chosen from the field name. The five-part form takes
                                    // both flags from parts 4 and 5.
                                    switch (s_parsedUBound)
                                    {
                                        case 3:
                                        case 4:
                                            Array.Resize(ref s_parsedLine, 6);

                                            string s_fldName = s_parsedLine[1] ?? "";
                                            // Hidden and derived codes, such as country,
                                            // laboratory, origin and numeric specimen type, are
                                            // exported but not displayed.
                                            if (s_fldName == (CommonFields.Hidden.Country_A ?? "") || s_fldName == (CommonFields.Hidden.Laboratory ?? "") || s_fldName == (CommonFields.Hidden.Origin ?? "") || s_fldName == (CommonFields.Location.Institution ?? "") || s_fldName == (CommonFields.Location.WardType ?? "") || s_fldName == (CommonFields.Origin.PatientType ?? "") || s_fldName == (CommonFields.Hidden.SpecimenTypeNumeric ?? "") || s_fldName == (CommonFields.Specimen.Reason ?? "") || s_fldName == (CommonFields.Hidden.DateOfDataEntry ?? "") || s_fldName == (CommonFields.Hidden.OrganismType ?? ""))
                                            {
                                                s_displayField = "No_Display";
                                                s_exportField = "Export";
                                            }
                                            else if (s_fldName == (CommonFields.Origin.FullName ?? ""))
                                            {
                                                // The full name is displayed but not exported.
                                                s_displayField = "Display";
                                                s_exportField = "No_Export";
                                            }
                                            else if (Strings.UCase(s_tmpString) == "ANTIBIOTIC TEST METHOD" || s_tmpString.ToUpperInvariant() == "ANTIBIOTIC TEST GUIDELINE")
                                            {
                                                // The test method and test guideline fields are
                                                // neither displayed nor exported. This check reads
                                                // the key text, not the specification name.
                                                s_displayField = "No_Display";
                                                s_exportField = "No_Export";
                                            }
                                            else
                                            {
                                                s_displayField = "Display";
                                                s_exportField = "Export";
                                            }
                                            break;

                                        case 5:
                                            // The explicit tokens are compared later with
                                            // "DISPLAY" and "EXPORT" without regard to case, so
                                            // "No_Display" or any misspelling turns the flag off.
                                            s_displayField = Strings.Trim(s_parsedLine[4]);
                                            s_exportField = Strings.Trim(s_parsedLine[5]);
                                            break;
                                    }

                                    // The name is passed through ValidateDBaseFieldName before it
                                    // is stored, while the type is kept exactly as given.
                                    Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ExportField.dbName = modDatabaseRoutines.ValidateDBaseFieldName(s_criteriaFieldName);
                                    Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ExportField.dbType = s_dbType;

                                    // A date field's format is parsed into that field's own
                                    // DateField, with the specimen-date flag false.
                                    if (Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ExportField.dbType == "DATE")
                                    {
                                        string s_dateAsTrimmedString = Strings.Trim(s_dateFormat);
                                        bool blnIsSpecimenDateFormat = false;
                                        DefineDateFormat(s_dateAsTrimmedString, ref Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ImportField.DateField, blnIsSpecimenDateFormat);
                                    }

                                    Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ExportField.dbLength = s_dbLength;

                                    // Legacy descriptions are renamed by exact, case-sensitive
                                    // match: "Ward" becomes "Location", but "ward" is left as it
                                    // is. This runs after the display decision above, which used
                                    // the original key text.
                                    switch (s_tmpString ?? "")
                                    {
                                        case "Patient ID":
                                        case "Patient number":
                                            s_tmpString = "Identification number";
                                            break;

                                        case "Data dntry date":
                                        case "Date of data":
                                            s_tmpString = "Date of data entry";
                                            break;

                                        case "Specimen code":
                                        case "Specimen type number":
                                            s_tmpString = "Specimen type (Numeric)";
                                            break;

                                        case "Ward":
                                            s_tmpString = "Location";
                                            break;

                                        case "Patient type":
                                            s_tmpString = "Age category";
                                            break;

                                        case "Reason for specimen":
                                            s_tmpString = "Reason";
                                            break;
                                    }

                                    // The export description and the import description both
                                    // receive the same possibly renamed text.
                                    Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ExportField.Description = s_tmpString;
                                    Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ImportField.CalnevioDescription = s_tmpString;

                                    if (s_configString.Contains(BacLinkConfigurationLibrary.MultipleFieldConfigurationFileDelimiter))
                                    {
                                        var localParamArray_2 = Array.Empty<string>();
                                        int fieldCount = 0;

                                        // When the value names several columns, up to three parts
                                        // fill the first, second and third local field names in
                                        // order.
                                        Misc.ParseDelimitedLine(s_configString, BacLinkConfigurationLibrary.MultipleFieldConfigurationFileDelimiter, true, ref fieldCount, ref localParamArray_2, 3, false);
                                        if (localParamArray_2.Length > 0)
                                        {
                                            Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ImportField.LocalFieldName = localParamArray_2[0];

                                            if (localParamArray_2.Length > 1)
                                            {
                                                Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ImportField.LocalFieldTwoName = localParamArray_2[1];

                                                if (localParamArray_2.Length > 2)
                                                {
                                                    Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ImportField.LocalFieldThreeName = localParamArray_2[2];
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Without the delimiter, the whole value is the single
                                        // local column name.
                                        Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ImportField.LocalFieldName = s_configString;
                                    }

                                    Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ImportField.IncludeInDisplay = Strings.UCase(s_displayField) == "DISPLAY";
                                    Globals.BacLinkFields[Globals.BacLinkFields.GetUpperBound(0)].ImportField.IncludeInExport = Strings.UCase(s_exportField) == "EXPORT";
                                }
                            }
                        }
                        else if (keyword == "[CODE LIST]" || keyword == "[CODE DICTIONARY]")
                        {
                            // A blank line inside a code list or code dictionary section is
                            // written as an empty line, so the copied entries keep their blank
                            // separators.
                            tempFile.WriteLine();
                        }

                        // Checked after every line, so the version and laboratory name lines can
                        // appear anywhere. Breaking out still disposes both streams.
                        if (GetVersionAndLabName && s_foundVersion && s_foundLabName)
                        {
                            break;
                        }
                    }
                }

                // A version-only read returns true even if neither line was found, so the caller
                // has to inspect Version and LaboratoryName itself.
                if (GetVersionAndLabName)
                {
                    return true;
                }

                // The version read from the file chooses the outcome: "A" offers an upgrade, "B"
                // is finished normally, and anything else, including a missing version line, is
                // rejected.
                switch (Globals.BaclinkConfig.Version ?? "")
                {
                    case "A":
                        // A version "A" file prompts for an update only when NoMessages is false.
                        // If the user declines, no guideline is chosen or saving fails, control
                        // falls to the final return false.
                        if (!NoMessages && MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ThisIsAConfigurationFileFromBacLinkForDOS + "\r" +
                            TorroTec.TorroTec_Resources.Resources.YouMustUpdateThisFileToUseBacLink2 + "\r\r" +
                            TorroTec.TorroTec_Resources.Resources.DoYouWantToUpdateTheFileNow, TorroTec.TorroTec_Resources.Resources.UpdateLaboratoryConfiguration,
                            MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            using (var gsForm = new GuidelineSelectionForm()) gsForm.ShowDialog();
                            if (!string.IsNullOrEmpty(Globals.BaclinkConfig.ImportFile.TestGuidelines))
                            {
                                // dBASE input from an upgraded file is switched to single rows
                                // before finishing.
                                if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.dBASE ?? ""))
                                {
                                    Globals.BaclinkConfig.ImportFile.SingleRows = true;
                                }

                                // The configuration is finished with the result and name counts v
                                // and t, then saved together with the temporary file of code
                                // entries. Only a successful save returns true.
                                FinishConfiguration(NoMessages, v, t, CallingArea);
                                if (BacLinkConfigurationLibrary.SaveConfigurationFile(Globals.BaclinkConfig, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, Globals.TemporaryFilesPath + Globals.ValidEntriesTempFile))
                                {
                                    return true;
                                }
                            }
                        }
                        break;

                    case "B":
                        // For the current version, success depends only on whether
                        // FinishConfiguration raised the cancel flag.
                        FinishConfiguration(NoMessages, v, t, CallingArea);
                        return !Globals.SystemCancelConversion;

                    default:
                        // The invalid-file message appears only in interactive mode with messages
                        // allowed; otherwise rejection is silent.
                        if (!NoMessages && !Globals.BatchMode)
                        {
                            Interaction.MsgBox(Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName + ":  " + TorroTec.TorroTec_Resources.Resources.InvalidConfigurationFile, MsgBoxStyle.OkOnly, null);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // Any exception raised while reading or parsing goes to the shared error handler,
                // and the method then returns false.
                bool WriteLog = false;
                MainModule.SystemErrorHandler(ex, "ReadBaclinkConfigurationFile", ModuleName, false, ref WriteLog);
            }
            // Reached by every path that did not return earlier: declined or failed upgrades,
            // invalid versions and caught errors.
            return false;
        }
    }
}
