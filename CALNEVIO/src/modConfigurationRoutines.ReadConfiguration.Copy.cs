/*
 * Loads the laboratory configuration text file into the application's global settings, then
 * derives dependent tables and defaults from what was read. ReadConfigurationFile resets state,
 * checks the header line and walks the file once. Bracketed lines set the current section, "key =
 * value" lines with a recognized key update Globals directly, and other lines are handled by
 * section to fill wards, institutions, departments, antibiotics, panels, profiles, data fields and
 * breakpoints. Code-list lines are copied to a temporary file during the pass and read back
 * afterwards by ReadValidCodes. After the pass it fills engine defaults, inherits and numbers
 * panels, links breakpoints to drugs, reads expert-rule sections, normalizes fields and may show
 * breakpoint dialogs; any exception makes it return false.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using System.Globalization;
using System.Windows.Forms;
using Microsoft.VisualBasic;

using TorroTec;
using CALNEVIO.Properties;

using static TorroTec.Misc;
using static CALNEVIO.modDatabaseTools;

namespace CALNEVIO
{
    static partial class modConfigurationRoutines
    {
        /// <summary>
        /// Returns false when the configuration file is missing or when any step throws. Otherwise
        /// it returns true, including when the file is empty or its first line is not the expected
        /// header; in that case only the defaults after the read loop are applied. Passing true for
        /// modifyLab skips the inheritance of empty panels in step 4, and the flag is also passed
        /// to the breakpoint dialogs. Passing true for suppressBreakpointCheck skips those dialogs,
        /// as batch mode does.
        /// </summary>
        public static bool ReadConfigurationFile(bool modifyLab = false, bool suppressBreakpointCheck = false)
        {

            // ResetKnownCodes runs first of all, before the file check, so it takes effect even
            // when the method returns false because the file is missing.
            ResetKnownCodes();

            // Character positions from Strings.InStr are 1-based and 0 means not found, so every
            // test below against 0 or 1 follows that convention.
            int equalsPosition = 0;
            int openPosition = 0, closePosition = 0, settingPosition = 0;

            // Holds the text found between parentheses in a key, such as the alignment and font
            // list of a heading line. It is parsed only in the clinical report format and alerts
            // sections, and it is read by the heading, footer and disabled-rule keys.
            string qualifier = string.Empty;
            string newLine = string.Empty;
            string category = string.Empty;
            string option = string.Empty, setting = string.Empty;
            int numFields = 0;
            float fLow = 0f, fHigh = 0f, fMeasure = 0f;
            // Working copy of the panel table, with one row per panel group 0 to 20 and one column
            // per antibiotic plus column 0. It holds the raw entries from [ANTIBIOTIC PANELS]: 0
            // for blank, -1 for X, otherwise the given number. It is widened by one column for
            // each antibiotic line, and steps 4 and 5 turn it into s_drugPanels.
            int[,] numeric = new int[21, 1];
            // The row whose entries an empty panel row copies in step 4: 1, 7 or 11.
            int parentPanel = 0;
            // Reused flag. In the read loop it becomes true once a recognized key has consumed the
            // line. Later it marks a profile drug match, the presence of a host-types column, and
            // whether a panel row inherits.
            bool proceed;

            int fieldNum;

            int code;

            // otherNames holds a profile group name and later the upper-cased host-types column of
            // a data field. remainder, profile and drugCodeComplete hold the primary part of a
            // profile line, its parenthesized part, and both parts joined.
            string otherNames = string.Empty,
                   completeName = string.Empty,
                   remainder, profile, nameComplex,
                   drugCodeComplete = string.Empty;

            // Shared output buffer of ParseDelimitedLine. Fields are read from index 1, and
            // several cases resize it so that the indexes they read exist.
            string[] value = { };

            // Counts of entries stored so far in the wards, institutions, departments and
            // services, antibiotics and species-specific breakpoints. Each list is filled from
            // index 1, so the counter is also the index of its last entry. nProf counts custom
            // profile groups, and profileGroup is the group of the current profile line.
            int listIndex = 0, locationIndex = 0,
                institutionIndex = 0, departmentIndex = 0,
                numSpecialBr = 0, nProf = 0, profileGroup = 0;

            // For each profile group 0 to 30, how many drugs have been placed in that row of
            // s_profileDrugs. It is incremented before writing, so the first drug of a group goes
            // to column 1.
            int[] profileIndex = { };

            string resultString;

            // Parallel to s_labDrugs by index: the validated, upper-cased field name from column 1
            // of each [ANTIBIOTICS] line. Profile entries and species-specific breakpoints are
            // matched to drug numbers by exact comparison with these names.
            string[] unqa = { };

            // Lines in these sections are never split at '='. Their option stays empty, so they
            // skip the key switch and go straight to the section handlers, which split them on
            // commas. An '=' inside a ward or institution name therefore stays part of the text.
            // The set compares case-insensitively.
            HashSet<string> restrictedMixedCaseSections = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase)
            {
                "[WARDS]",
                "[INSTITUTIONS]",
                "[SERVICES]",
                "[DEPARTMENTS]"
            };

            // alertsBegin is set by HEADING TEXT, reportBegin by BEGIN REPORT, footerBegin by
            // INCLUDE FOOTER, and isolateListingFound by the column count of [DATA FIELDS] lines.
            // Step 17 supplies defaults for each flag left false.
            bool found, somethingFound, alertsBegin = false, reportBegin, footerBegin, isolateListingFound = false;
            // missedList collects, comma-separated, the drug codes of species-specific breakpoints
            // that match no antibiotic. resultIndex is reused for field numbers, panel rows and
            // running numbers.
            string missedList;
            int resultIndex;

            // Filled by FindStandardFields in step 12 with the positions of the core fields; step
            // 13 uses them to look up database lengths for truncation.
            CoreFieldPositions coreFields = new CoreFieldPositions();

            // Any exception from here to the end jumps to the catch. Globals already assigned from
            // earlier lines keep those values.
            try
            {
                // -------------------------------------------------
                // --- (0) set defaults in configuration settings --
                // -------------------------------------------------

                InitializeLaboratory(false);

                // These two report options start as true. They are turned off only by an explicit
                // setting other than YES or TRUE further down.
                Globals.s_clinicalReportFormat.ConditionalAntibioticReporting = true;
                Globals.s_clinicalReportFormat.PrintClinicalMessage = true;

                // Sized to the library's maximum field count plus one because ParseDelimitedLine
                // results are read from index 1.
                value = new string[TorroTec.CommonFields.MaximumSplitFieldCount + 1];

                // One-element arrays leave index 0 empty, so the first disabled rule lands at
                // index 1 and UBound equals the number of disabled rules.
                Globals.s_disabledPredefinedExpertRulesSource = new string[1];
                Globals.s_disabledPredefinedExpertRulesDescriptionShort = new string[1];

                // These flags record whether BEGIN REPORT and INCLUDE FOOTER keys were seen. Step
                // 17 applies defaults for whichever one was not.
                reportBegin = false;
                footerBegin = false;

                // Lines that come before any section header are processed with an empty category,
                // so only recognized keys on them take effect.
                category = string.Empty;

                // -----------------
                // ---- (1.1) try to find configuration file ------
                // -----------------

                proceed = false;
                // When FileExists returns false, the method returns false at once, before the file
                // is opened and before any of the later steps run.
                if (!modDatabaseTools.FileExists(Globals.s_applicationConfigPath, Globals.Laboratory.ConfigurationFile, true, ref proceed))
                {
                    return false;
                }

                // -----------------
                // ---- (2) read configuration file ------
                // -----------------

                using (StreamReader openConfiguration = new StreamReader(string.Concat(Globals.s_applicationConfigPath, Globals.Laboratory.ConfigurationFile)))
                {
                    // An empty file skips the whole read. The method then continues with the steps
                    // below and still returns true.
                    if (!openConfiguration.EndOfStream)
                    {
                        newLine = openConfiguration.ReadLine();

                        // Only a file whose first line is this header, compared after
                        // upper-casing, is read. Any other first line leaves the settings at their
                        // defaults, and the method still returns true.
                        if (newLine.NullSafeUpperInvariant() == "[CALNEVIO CONFIGURATION FILE]")
                        {
                            // The temporary valid-entries file is created or overwritten on each
                            // read and receives the code-list lines. It is closed when this block
                            // ends, which is before ReadValidCodes reads it in step 16.
                            using (StreamWriter validEntries = new StreamWriter(string.Concat(Globals.TemporaryFilesPath, Globals.TempFileValidEntriesSession)))
                            {
                                // This literal is the first argument passed to
                                // GetCountryAndLabCodesFromConfigFileName.
                                string strLocLab = "WINDOWS";

                                // Country code and name are copied to locals because they are
                                // passed by reference below. The possibly updated values are
                                // written back right after the call.
                                string originalCountryCode = Globals.Laboratory.CountryCode,
                                       originalCountryName = Globals.Laboratory.CountryName;

                                // The laboratory code comes from the return value. It and the
                                // country code are therefore set before any line of the file is
                                // read, which LABORATORY NAME relies on.
                                Globals.Laboratory.LaboratoryCode = GetCountryAndLabCodesFromConfigFileName(strLocLab, ref originalCountryCode, ref originalCountryName);

                                Globals.Laboratory.CountryCode = originalCountryCode;
                                Globals.Laboratory.CountryName = originalCountryName;

                                // Each pass reads one line. The state carried between lines is
                                // category, qualifier, the list counters and the arrays widened so
                                // far.
                                while (!openConfiguration.EndOfStream)
                                {

                                    // -----------------
                                    // ---- (2.1) area ------
                                    // -----------------

                                    newLine = openConfiguration.ReadLine();

                                    // Blank or whitespace-only lines go to the else branch at the
                                    // end of the loop, where they are kept only inside code-list
                                    // sections.
                                    if (!string.IsNullOrWhiteSpace(newLine))
                                    {
                                        // Trimming here means leading spaces never hide a section
                                        // header or shift the '=' and parenthesis positions found
                                        // below.
                                        newLine = newLine.Trim();

                                        // -----------------
                                        // ---- (2.2) list of codes ------
                                        // -----------------

                                        if (Strings.InStr(newLine.NullSafeUpperInvariant(), "[CODE LIST:", CompareMethod.Binary) == 1
                                            || Strings.InStr(newLine.NullSafeUpperInvariant(), "[ERROR CHECKING:", CompareMethod.Binary) == 1)
                                        {
                                            // A header that begins with "[CODE LIST:" or "[ERROR
                                            // CHECKING:" is written verbatim to the temporary
                                            // file, so ReadValidCodes still sees which list
                                            // follows.
                                            validEntries.WriteLine(newLine);
                                            // Replacing the header with the generic name lets the
                                            // switch below treat every code-list header alike, set
                                            // the category and move on.
                                            newLine = "[CODE LIST]";
                                        }

                                        // Known section headers set the category and end
                                        // processing of the line. Anything else falls through to
                                        // the generic header check and key parsing.
                                        switch (newLine.NullSafeUpperInvariant())
                                        {

                                            // -----------------
                                            // ---- (2.3) other categories ------
                                            // -----------------

                                            case "[CALNEVIO CONFIGURATION FILE]":
                                            case "[LABORATORY]":
                                            case "[HARDWARE]":
                                            case "[NHSN]":
                                            case "[DATA FIELDS]":
                                            case "[ADDITIONAL CLUSTER FIELDS]":
                                            case "[WARDS]":
                                            case "[INSTITUTIONS]":
                                            case "[DEPARTMENTS]":
                                            case "[SERVICES]":
                                            case "[ANTIBIOTICS]":
                                            case "[ANTIBIOTIC PANELS]":
                                            case "[ANTIBIOTIC PROFILES]":
                                            case "[ANTIBIOTIC SPECIES-SPECIFIC BREAKPOINTS]":
                                            case "[CLINICAL REPORT FORMAT]":
                                            case "[CODE LIST]":
                                            case "[CODE LIST SETTINGS]":
                                            case "[ENCRYPTION SETTINGS]":
                                                // The category is stored trimmed and upper-cased,
                                                // which is the form every later comparison expects.
                                                category = newLine.Trim().NullSafeUpperInvariant();
                                                // continue skips the rest of the loop body, so a
                                                // header line is never parsed as a key or passed to
                                                // section handling.
                                                continue; // next

                                            default:
                                                // Leaves the switch only; the loop body goes on for
                                                // this line.
                                                break; // exit Select
                                        }

                                        // Any other line starting with '[' also becomes the
                                        // category, for example an alerts section tested in step
                                        // 2.4.1. Such a line is not skipped, but without '=' it
                                        // reaches section handling and matches no case.
                                        if (Strings.Left(newLine, 1) == "[")
                                        {
                                            category = newLine.Trim().NullSafeUpperInvariant();
                                        }

                                        // -----------------
                                        // ---- (2.4) concatenate values ------
                                        // -----------------

                                        equalsPosition = Strings.InStr(newLine, "=", CompareMethod.Binary);

                                        // Reset on every line so that a line without '=' cannot
                                        // reuse the key or value of the line before it.
                                        proceed = false;
                                        option = string.Empty;
                                        setting = string.Empty;
                                        // Keys are parsed only when the line contains '=' and the
                                        // current section is not one of the restricted list
                                        // sections.
                                        if ((equalsPosition != 0) && (!restrictedMixedCaseSections.Contains(category)))
                                        {
                                            fieldNum = 0;
                                            // Splits the line at '='. Only field 1, the key, is
                                            // taken from the result; the value is recomputed below
                                            // from the raw line.
                                            ParseDelimitedLine(newLine, "=", true, ref fieldNum, ref value);

                                            option = value[1];

                                            // A line that starts with '=' gives an empty key.
                                            // proceed stays false and the line goes to section
                                            // handling.
                                            if (!string.IsNullOrEmpty(option))
                                            {
                                                // Searches for '=' starting at the key's length, so
                                                // the first '=' after the key is found. Example: in
                                                // "Number of reports per page = 3" the key has 26
                                                // characters and the '=' sits at 28. Mid from 29
                                                // gives " 3", trimmed to "3". Any later '=' stays
                                                // inside the value.
                                                settingPosition = Strings.InStr(Strings.Len(option), newLine, "=");
                                                setting = Strings.Mid(newLine, settingPosition + 1).Trim();

                                                // -----------------
                                                // ---- (2.4.1) allow parentheses in clinical report format or clinical alert ------
                                                // -----------------

                                                if (category.NullSafeUpperInvariant() == "[CLINICAL REPORT FORMAT]" || category.NullSafeUpperInvariant() == "[EXPERT RULES:  ALERTS]")
                                                {
                                                    // Only in these two sections may a key carry a
                                                    // parenthesized qualifier. For example, "Heading
                                                    // text (Center, Arial, 14, Bold)" becomes the key
                                                    // "Heading text" with the qualifier "Center, Arial,
                                                    // 14, Bold".
                                                    openPosition = Strings.InStr(option, "(", CompareMethod.Binary);
                                                    closePosition = Strings.InStr(option, ")", CompareMethod.Binary);

                                                    // A '(' must come before a ')' to count. Otherwise
                                                    // the key is kept whole and the qualifier is not
                                                    // updated.
                                                    if (openPosition > 0 && closePosition > openPosition)
                                                    {
                                                        qualifier = Strings.Mid(option, openPosition + 1, closePosition - openPosition - 1).Trim();
                                                        option = Strings.Left(option, openPosition - 1).Trim();
                                                    }
                                                }

                                                // -----------------
                                                // ---- (2.4.2) areas supported ------
                                                // -----------------

                                                proceed = true;
                                                // A recognized key is applied wherever it appears,
                                                // whatever the current section, and proceed stays
                                                // true so the line skips section handling. An
                                                // unrecognized key sets proceed back to false, and
                                                // the line falls through with option and setting
                                                // already split.
                                                switch (option.NullSafeUpperInvariant())
                                                {

                                                    case "CONFIGURATION VERSION":
                                                        // The version text is stored in lower case.
                                                        Globals.Laboratory.ConfigFileVersion = setting.NullSafeLowerInvariant();
                                                        break;

                                                    case "SUPPLEMENTAL DATA FIELD LIST":
                                                        Globals.Laboratory.SupplementalDataFieldList = setting.Trim();
                                                        break;

                                                    // These keys are accepted and ignored. proceed stays
                                                    // true, so the lines change nothing and also skip
                                                    // section handling.
                                                    case "ANTIBIOTIC CODE LIST VERSION":
                                                    case "MESSAGE LANGUAGE":
                                                    case "SPECIMEN LANGUAGE":
                                                    case "ANTIBIOTIC LANGUAGE":
                                                        break;

                                                    case "LABORATORY NAME":
                                                        Globals.Laboratory.LaboratoryName = setting;
                                                        // True only when the country code, set before the
                                                        // loop, is exactly USA and the laboratory name
                                                        // contains NARMS in any case.
                                                        Globals.s_narmsLab = Globals.Laboratory.CountryCode == "USA" && Strings.InStr(Globals.Laboratory.LaboratoryName.NullSafeUpperInvariant(), "NARMS", CompareMethod.Binary) > 0;
                                                        break;

                                                    // When the value of the singular key contains
                                                    // ANIMAL, all four laboratory kinds are turned on.
                                                    case "LABORATORY TYPE":
                                                        if (setting.NullSafeUpperInvariant().Contains("ANIMAL"))
                                                        {
                                                            Globals.Laboratory.HumanLab = true;
                                                            Globals.Laboratory.AnimalLab = true;
                                                            Globals.Laboratory.FoodLab = true;
                                                            Globals.Laboratory.EnvironmentalLab = true;
                                                        }
                                                        else
                                                        {
                                                            // Any other value turns on only HumanLab and leaves
                                                            // the other three kinds as they were.
                                                            Globals.Laboratory.HumanLab = true;
                                                        }
                                                        break;

                                                    // Each kind is switched on by its word appearing
                                                    // anywhere in the value, in any case. Example:
                                                    // "Human, Food" sets HumanLab and FoodLab and clears
                                                    // AnimalLab and EnvironmentalLab.
                                                    case "LABORATORY TYPES":
                                                        Globals.Laboratory.HumanLab = setting.NullSafeUpperInvariant().Contains("HUMAN");
                                                        Globals.Laboratory.AnimalLab = setting.NullSafeUpperInvariant().Contains("ANIMAL");
                                                        Globals.Laboratory.FoodLab = setting.NullSafeUpperInvariant().Contains("FOOD");
                                                        Globals.Laboratory.EnvironmentalLab = setting.NullSafeUpperInvariant().Contains("ENVIRONMENT");
                                                        // When none of the four words appears, HumanLab is
                                                        // forced on so that at least one kind is set.
                                                        if (!(Globals.Laboratory.HumanLab || Globals.Laboratory.AnimalLab || Globals.Laboratory.FoodLab || Globals.Laboratory.EnvironmentalLab))
                                                        {
                                                            Globals.Laboratory.HumanLab = true;
                                                        }
                                                        break;

                                                    case "GLASS":
                                                        // bool.Parse accepts only true or false, in any case
                                                        // and with surrounding spaces. Any other text
                                                        // throws, and the whole read ends in the catch with
                                                        // false. The same holds for every bool.Parse and
                                                        // int.Parse below.
                                                        Globals.Laboratory.GlassMode = bool.Parse(setting);
                                                        break;

                                                    case "EGASP":
                                                        Globals.Laboratory.EGASP_Mode = bool.Parse(setting);
                                                        break;

                                                    case "CALIPER":
                                                        // Only YES, in any case, turns the flag on; every
                                                        // other value turns it off.
                                                        Globals.Laboratory.Caliper = "YES" == setting.NullSafeUpperInvariant();
                                                        break;

                                                    case "CALIPER PORT":
                                                        // The port is kept, upper-cased, only when it is COM
                                                        // followed by exactly one digit, in any case. "com3"
                                                        // becomes COM3, while COM10 or an empty value
                                                        // becomes NONE.
                                                        Globals.Laboratory.CaliperPort = new Regex(@"^COM\d$", RegexOptions.IgnoreCase).IsMatch(setting) ? setting.NullSafeUpperInvariant() : "NONE";
                                                        break;

                                                    case "DEFAULT BREAKPOINTS":
                                                        Globals.Laboratory.BreakpointReference = setting;
                                                        // Two older reference names are replaced by exact,
                                                        // case-sensitive comparison. Any other value is
                                                        // stored as given.
                                                        if (Globals.Laboratory.BreakpointReference == "NCCLS")
                                                        {
                                                            Globals.Laboratory.BreakpointReference = "CLSI";
                                                        }
                                                        else if (Globals.Laboratory.BreakpointReference == "EUCST")
                                                        {
                                                            Globals.Laboratory.BreakpointReference = "EUCAST";
                                                        }
                                                        break;

                                                    case "DEFAULT TEST METHOD":
                                                        // Maps the method name to 0, 1 or 2. An unknown name
                                                        // falls back to 0, the same value as DISK DIFFUSION.
                                                        switch (setting.NullSafeUpperInvariant())
                                                        {
                                                            case "DISK DIFFUSION":
                                                                Globals.Laboratory.DefaultTestMethod = 0;
                                                                break;

                                                            case "MIC":
                                                                Globals.Laboratory.DefaultTestMethod = 1;
                                                                break;

                                                            case "ETEST":
                                                                Globals.Laboratory.DefaultTestMethod = 2;
                                                                break;

                                                            default:
                                                                Globals.Laboratory.DefaultTestMethod = 0;
                                                                break;
                                                        }
                                                        break;

                                                    case "NUMBER OF REPORTS PER PAGE":
                                                        // Val reads the leading number, so "3 per page"
                                                        // gives 3. A value of 0, or text with no leading
                                                        // number, gives 2.
                                                        Globals.s_clinicalReportFormat.NumberOfReportsPerPage = Convert.ToInt32(Conversion.Val(setting));
                                                        if (Globals.s_clinicalReportFormat.NumberOfReportsPerPage == 0)
                                                        {
                                                            Globals.s_clinicalReportFormat.NumberOfReportsPerPage = 2;
                                                        }
                                                        break;

                                                    case "BEGIN REPORT":
                                                        reportBegin = true;
                                                        if (Strings.InStr(setting.NullSafeUpperInvariant(), "LINE", CompareMethod.Binary) > 0)
                                                        {
                                                            Globals.s_clinicalReportFormat.BeginReport = Convert.ToInt32(Conversion.Val(Strings.Mid(setting, Strings.InStr(setting.NullSafeUpperInvariant(), "LINE", CompareMethod.Binary) + 4).Trim()));
                                                        }

                                                        // A result of 0, whether from a missing number or
                                                        // because nothing was set before, becomes 2.
                                                        if (Globals.s_clinicalReportFormat.BeginReport == 0)
                                                        {
                                                            Globals.s_clinicalReportFormat.BeginReport = 2;
                                                        }
                                                        break;

                                                    case "LOGO FILE":
                                                        Globals.s_clinicalReportFormat.LogoFile = setting.Trim();
                                                        break;

                                                    case "HEADING TEXT":
                                                        // Any HEADING TEXT line marks the heading as
                                                        // configured, which stops step 17 from replacing it
                                                        // with the default four-line heading.
                                                        alertsBegin = true;
                                                        // Resizing to UBound + 2 appends one slot: an array
                                                        // of length 3 has UBound 2 and becomes length 4. The
                                                        // three arrays grow together, so the new text, font
                                                        // and alignment share the last index.
                                                        Array.Resize(ref Globals.s_clinicalReportFormat.ReportHeading, Information.UBound(Globals.s_clinicalReportFormat.ReportHeading, 1) + 1 + 1);
                                                        Array.Resize(ref Globals.s_clinicalReportFormat.ReportHeadingFont, Information.UBound(Globals.s_clinicalReportFormat.ReportHeadingFont, 1) + 1 + 1);
                                                        Array.Resize(ref Globals.s_clinicalReportFormat.ReportHeadingAlignment, Information.UBound(Globals.s_clinicalReportFormat.ReportHeadingAlignment, 1) + 1 + 1);

                                                        // The heading text is stored after Unquote, while
                                                        // the font details come from the qualifier.
                                                        setting = setting.Unquote();

                                                        fieldNum = 0;
                                                        // The qualifier is split, not the value. Field 1 is
                                                        // the alignment, 2 the font name, 3 the size and 4
                                                        // the style words. Example: "(Center, Arial, 14,
                                                        // Bold)" gives a centred 14-point bold heading line.
                                                        ParseDelimitedLine(qualifier, ",", true, ref fieldNum, ref value);

                                                        // Length 5 makes indexes 1 to 4 readable without
                                                        // going out of range when the qualifier has fewer
                                                        // fields.
                                                        Array.Resize(ref value, 5);

                                                        // A ref local to the global format, so the writes
                                                        // below change the global itself rather than a copy.
                                                        ref var s_cRF = ref Globals.s_clinicalReportFormat;

                                                        // The BlankLine marker stores an empty heading line,
                                                        // so a heading line can be left empty on purpose.
                                                        if (setting == BlankLine)
                                                        {
                                                            s_cRF.ReportHeading[Information.UBound(s_cRF.ReportHeading, 1)] = string.Empty;
                                                        }
                                                        else
                                                        {
                                                            s_cRF.ReportHeading[Information.UBound(s_cRF.ReportHeading, 1)] = setting;
                                                        }

                                                        // Indexed by the last heading position, which equals
                                                        // the last font and alignment positions because all
                                                        // three arrays grew by one together.
                                                        ref var s_cRFHeading = ref Globals.s_clinicalReportFormat.ReportHeadingFont[Information.UBound(s_cRF.ReportHeading, 1)];
                                                        s_cRFHeading.TheFontName = value[2];
                                                        s_cRFHeading.TheFontSize = Convert.ToSingle(Conversion.Val(value[3]));
                                                        s_cRFHeading.TheFontCharSet = Globals.s_languageCharacterSet;
                                                        // Style words are found anywhere in field 4, in any
                                                        // case, so "Bold Underline" sets two flags. Italics
                                                        // is recognized only as the full word ITALICS.
                                                        s_cRFHeading.TheFontBold = Strings.InStr(value[4].NullSafeUpperInvariant(), "BOLD", CompareMethod.Binary) > 0;
                                                        s_cRFHeading.TheFontItalic = Strings.InStr(value[4].NullSafeUpperInvariant(), "ITALICS", CompareMethod.Binary) > 0;
                                                        s_cRFHeading.TheFontUnderline = Strings.InStr(value[4].NullSafeUpperInvariant(), "UNDERLINE", CompareMethod.Binary) > 0;

                                                        // Alignment codes are 0 for left, 1 for centre and 2
                                                        // for right. An empty field means centre for
                                                        // headings, and an unknown word leaves the new slot
                                                        // at 0.
                                                        switch (value[1].NullSafeUpperInvariant())
                                                        {
                                                            case "LEFT":
                                                                s_cRF.ReportHeadingAlignment[Information.UBound(s_cRF.ReportHeading, 1)] = 0;
                                                                break;
                                                            case "RIGHT":
                                                                s_cRF.ReportHeadingAlignment[Information.UBound(s_cRF.ReportHeading, 1)] = 2;
                                                                break;
                                                            case "CENTER":
                                                                s_cRF.ReportHeadingAlignment[Information.UBound(s_cRF.ReportHeading, 1)] = 1;
                                                                break;
                                                            case "":
                                                                s_cRF.ReportHeadingAlignment[Information.UBound(s_cRF.ReportHeading, 1)] = 1;
                                                                break;
                                                        }
                                                        break;

                                                    case "INCLUDE FOOTER":
                                                        // Only YES turns the footer on. The key's presence
                                                        // alone also stops step 17 from forcing the footer
                                                        // on.
                                                        Globals.s_clinicalReportFormat.ReportFooterInclude = setting.NullSafeUpperInvariant() == "YES";
                                                        footerBegin = true;
                                                        break;

                                                    case "FOOTER TEXT":
                                                        // Each FOOTER TEXT line appends one footer line,
                                                        // with its text, font and alignment arrays growing
                                                        // together as for headings.
                                                        Array.Resize(ref Globals.s_clinicalReportFormat.ReportFooter, Information.UBound(Globals.s_clinicalReportFormat.ReportFooter, 1) + 1 + 1);
                                                        Array.Resize(ref Globals.s_clinicalReportFormat.ReportFooterFont, Information.UBound(Globals.s_clinicalReportFormat.ReportFooterFont, 1) + 1 + 1);
                                                        Array.Resize(ref Globals.s_clinicalReportFormat.ReportFooterAlignment, Information.UBound(Globals.s_clinicalReportFormat.ReportFooterAlignment, 1) + 1 + 1);

                                                        setting = setting.Unquote();

                                                        fieldNum = 0;
                                                        // Footer font fields come from the qualifier in the
                                                        // same order as for headings: alignment, name, size,
                                                        // style.
                                                        ParseDelimitedLine(qualifier, ",", true, ref fieldNum, ref value);

                                                        Array.Resize(ref value, 5);

                                                        ref var s_cRF2 = ref Globals.s_clinicalReportFormat;

                                                        // Footer text is stored as given after Unquote;
                                                        // there is no BlankLine check for footers.
                                                        s_cRF2.ReportFooter[Information.UBound(s_cRF2.ReportFooter, 1)] = setting;

                                                        s_cRF2.ReportFooterFont[Information.UBound(s_cRF2.ReportFooter, 1)].TheFontName = value[2];
                                                        s_cRF2.ReportFooterFont[Information.UBound(s_cRF2.ReportFooter, 1)].TheFontSize = Convert.ToSingle(Conversion.Val(value[3]));
                                                        s_cRF2.ReportFooterFont[Information.UBound(s_cRF2.ReportFooter, 1)].TheFontCharSet = Globals.s_languageCharacterSet;
                                                        s_cRF2.ReportFooterFont[Information.UBound(s_cRF2.ReportFooter, 1)].TheFontBold = Strings.InStr(value[4].NullSafeUpperInvariant(), "BOLD", CompareMethod.Binary) > 0;
                                                        s_cRF2.ReportFooterFont[Information.UBound(s_cRF2.ReportFooter, 1)].TheFontItalic = Strings.InStr(value[4].NullSafeUpperInvariant(), "ITALICS", CompareMethod.Binary) > 0;
                                                        s_cRF2.ReportFooterFont[Information.UBound(s_cRF2.ReportFooter, 1)].TheFontUnderline = Strings.InStr(value[4].NullSafeUpperInvariant(), "UNDERLINE", CompareMethod.Binary) > 0;

                                                        switch (value[1].NullSafeUpperInvariant())
                                                        {
                                                            case "LEFT":
                                                                s_cRF2.ReportFooterAlignment[Information.UBound(s_cRF2.ReportFooter, 1)] = 0;
                                                                break;

                                                            case "RIGHT":
                                                                s_cRF2.ReportFooterAlignment[Information.UBound(s_cRF2.ReportFooter, 1)] = 2;
                                                                break;

                                                            case "CENTER":
                                                                s_cRF2.ReportFooterAlignment[Information.UBound(s_cRF2.ReportFooter, 1)] = 1;
                                                                break;

                                                            case "":
                                                                // An empty alignment means left for footers, whereas
                                                                // for headings it means centre.
                                                                s_cRF2.ReportFooterAlignment[Information.UBound(s_cRF2.ReportFooter, 1)] = 0;
                                                                break;
                                                        }

                                                        break;

                                                    case "DATA FIELDS FONT":

                                                        fieldNum = 0;
                                                        // Here the font list is in the value, not in
                                                        // parentheses. Field 2 is the name, 3 the size and 4
                                                        // the style words; field 1 is not read.
                                                        ParseDelimitedLine(setting, ",", true, ref fieldNum, ref value);

                                                        Array.Resize(ref value, 5);

                                                        ref var s_cRF3 = ref Globals.s_clinicalReportFormat;

                                                        s_cRF3.DataFieldsFont.TheFontName = value[2];
                                                        s_cRF3.DataFieldsFont.TheFontSize = Convert.ToSingle(Conversion.Val(value[3]));
                                                        s_cRF3.DataFieldsFont.TheFontCharSet = Globals.s_languageCharacterSet;

                                                        // With no style field, continue moves straight to
                                                        // the next line, and the bold, italic and underline
                                                        // flags keep their earlier values.
                                                        if (string.IsNullOrEmpty(value[4])) { continue; } // next

                                                        s_cRF3.DataFieldsFont.TheFontBold = Strings.InStr(value[4].NullSafeUpperInvariant(), "BOLD", CompareMethod.Binary) > 0;
                                                        s_cRF3.DataFieldsFont.TheFontItalic = Strings.InStr(value[4].NullSafeUpperInvariant(), "ITALICS", CompareMethod.Binary) > 0;
                                                        s_cRF3.DataFieldsFont.TheFontUnderline = Strings.InStr(value[4].NullSafeUpperInvariant(), "UNDERLINE", CompareMethod.Binary) > 0;

                                                        break;

                                                    case "DATA FIELDS TOP LEFT":
                                                        // The value is a data-field name looked up among the
                                                        // fields read so far, so it resolves only if the
                                                        // [DATA FIELDS] section came earlier in the file.
                                                        // Each matching line appends the field number; an
                                                        // unknown name is skipped without notice.
                                                        resultIndex = GetFieldNumberFromFieldName(ref Globals.s_labDataFields, setting);

                                                        if (resultIndex > 0)
                                                        {
                                                            Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsClinical1, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical1, 1) + 1 + 1);
                                                            Globals.s_clinicalReportFormat.DataFieldsClinical1[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical1, 1)] = resultIndex;
                                                        }

                                                        break;

                                                    case "DATA FIELDS TOP RIGHT":
                                                        // Same pattern for the top-right block and, below,
                                                        // for the results block. The order of the lines sets
                                                        // the order of the appended field numbers.
                                                        resultIndex = GetFieldNumberFromFieldName(ref Globals.s_labDataFields, setting);

                                                        if (resultIndex > 0)
                                                        {
                                                            Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsClinical2, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical2, 1) + 1 + 1);
                                                            Globals.s_clinicalReportFormat.DataFieldsClinical2[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical2, 1)] = resultIndex;
                                                        }

                                                        break;

                                                    case "DATA FIELDS RESULTS":
                                                        resultIndex = GetFieldNumberFromFieldName(ref Globals.s_labDataFields, setting);

                                                        if (resultIndex > 0)
                                                        {
                                                            Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsResults, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsResults, 1) + 1 + 1);
                                                            Globals.s_clinicalReportFormat.DataFieldsResults[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsResults, 1)] = resultIndex;
                                                        }

                                                        break;

                                                    case "MEASUREMENTS AND INTERPRETATIONS":
                                                        // Only YES or TRUE has an effect, turning the option
                                                        // on. Any other value leaves it unchanged.
                                                        switch (setting.NullSafeUpperInvariant())
                                                        {
                                                            case "YES":
                                                            case "TRUE":
                                                                Globals.s_clinicalReportFormat.MeasurementsAndInterpretations = true;
                                                                break;
                                                        }
                                                        break;

                                                    case "CONDITIONAL ANTIBIOTIC REPORTING":
                                                        // YES or TRUE keeps this option on; any other value
                                                        // turns it off. PRINT CLINICAL MESSAGE below works
                                                        // the same way.
                                                        switch (setting.NullSafeUpperInvariant())
                                                        {
                                                            case "YES":
                                                            case "TRUE":
                                                                Globals.s_clinicalReportFormat.ConditionalAntibioticReporting = true;
                                                                break;
                                                            default:
                                                                Globals.s_clinicalReportFormat.ConditionalAntibioticReporting = false;
                                                                break;
                                                        }
                                                        break;

                                                    case "PRINT CLINICAL MESSAGE":
                                                        switch (setting.NullSafeUpperInvariant())
                                                        {
                                                            case "YES":
                                                            case "TRUE":
                                                                Globals.s_clinicalReportFormat.PrintClinicalMessage = true;
                                                                break;
                                                            default:
                                                                Globals.s_clinicalReportFormat.PrintClinicalMessage = false;
                                                                break;
                                                        }
                                                        break;

                                                    case "EXPERT RULE DISABLED":
                                                        // Only rules whose source, taken from the qualifier
                                                        // in parentheses, is "CALNEVIO" or "ELRETIA" are
                                                        // recorded as disabled. Other sources are ignored
                                                        // without notice. The source and short description
                                                        // arrays grow together, so entry n of one belongs
                                                        // with entry n of the other.
                                                        switch (qualifier.NullSafeUpperInvariant())
                                                        {
                                                            case "CALNEVIO":
                                                            case "ELRETIA":
                                                                // With one disabled rule the arrays have length 2
                                                                // and UBound 1. Resizing to UBound + 2 gives length
                                                                // 3, and the new entry is written at index 2.
                                                                Array.Resize(ref Globals.s_disabledPredefinedExpertRulesSource, Information.UBound(Globals.s_disabledPredefinedExpertRulesSource, 1) + 1 + 1);
                                                                Array.Resize(ref Globals.s_disabledPredefinedExpertRulesDescriptionShort, Information.UBound(Globals.s_disabledPredefinedExpertRulesDescriptionShort, 1) + 1 + 1);

                                                                Globals.s_disabledPredefinedExpertRulesSource[Information.UBound(Globals.s_disabledPredefinedExpertRulesSource, 1)] = qualifier;
                                                                Globals.s_disabledPredefinedExpertRulesDescriptionShort[Information.UBound(Globals.s_disabledPredefinedExpertRulesDescriptionShort, 1)] = setting;
                                                                break;
                                                        }
                                                        break;

                                                    case "LEGACY BREAKPOINTS NOTIFICATION YEAR":
                                                        // ToInvariantInt converts the text. The notification
                                                        // year, revision and dates set here are compared
                                                        // with the engine's constants in step 19.
                                                        Globals.Laboratory.LegacyBreakpointsNotificationYear = setting.ToInvariantInt();
                                                        break;

                                                    case "LEGACY BREAKPOINTS NOTIFICATION REVISION NUMBER":
                                                        Globals.Laboratory.LegacyBreakpointsNotificationRevisionNumber = setting.ToInvariantInt();
                                                        break;

                                                    case "LEGACY BREAKPOINTS NOTIFICATION DATE":
                                                        // The date must match MacroDateFormat exactly in the
                                                        // invariant culture. Otherwise ParseExact throws and
                                                        // the read fails; the two other date keys below
                                                        // behave the same way.
                                                        Globals.Laboratory.LegacyBreakpointsNotificationDate = DateTime.ParseExact(setting, TorroTec.DateFormatStrings.MacroDateFormat, CultureInfo.InvariantCulture);
                                                        break;

                                                    case "USE DYNAMIC BREAKPOINTS":
                                                        // This setting decides which breakpoint dialog step
                                                        // 19 may show, and whether the dynamic-rules block
                                                        // passes expert rules to the engine.
                                                        Globals.Laboratory.UseDynamicBreakpoints = bool.Parse(setting);
                                                        break;

                                                    case "DYNAMIC BREAKPOINTS NOTIFICATION YEAR":
                                                        Globals.Laboratory.DynamicBreakpointsNotificationYear = setting.ToInvariantInt();
                                                        break;

                                                    case "DYNAMIC BREAKPOINTS NOTIFICATION DATE":
                                                        Globals.Laboratory.DynamicBreakpointsNotificationDate = DateTime.ParseExact(setting, TorroTec.DateFormatStrings.MacroDateFormat, CultureInfo.InvariantCulture);
                                                        break;

                                                    case "DYNAMIC BREAKPOINTS RECOMMENDATION YEAR":
                                                        Globals.Laboratory.DynamicBreakpointsRecommendationYear = setting.ToInvariantInt();
                                                        break;

                                                    case "DYNAMIC BREAKPOINTS RECOMMENDATION DATE":
                                                        Globals.Laboratory.DynamicBreakpointsRecommendationDate = DateTime.ParseExact(setting, TorroTec.DateFormatStrings.MacroDateFormat, CultureInfo.InvariantCulture);
                                                        break;

                                                    case "ROUND HALF DILUTIONS":
                                                        // The engine configuration is created on first use
                                                        // by any of these keys; if no key creates it, step 3
                                                        // uses the default configuration. A configuration
                                                        // created here keeps its constructor values, and
                                                        // step 3 fills in only a guideline year of 0.
                                                        if (Globals.Laboratory.AMR_EngineConfig == null)
                                                        {
                                                            Globals.Laboratory.AMR_EngineConfig = new AMR_Engine.InterpretationConfiguration();
                                                        }
                                                        Globals.Laboratory.AMR_EngineConfig.RoundHalfDilutions = bool.Parse(setting);
                                                        break;

                                                    case "USE INTRINSIC RESISTANCE RULES":
                                                        if (Globals.Laboratory.AMR_EngineConfig == null)
                                                        {
                                                            Globals.Laboratory.AMR_EngineConfig = new AMR_Engine.InterpretationConfiguration();
                                                        }
                                                        Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = bool.Parse(setting);
                                                        break;

                                                    case "GUIDELINE YEAR":
                                                        if (Globals.Laboratory.AMR_EngineConfig == null)
                                                        {
                                                            Globals.Laboratory.AMR_EngineConfig = new AMR_Engine.InterpretationConfiguration();
                                                        }
                                                        // A year of 0 here is later replaced by the default
                                                        // configuration's year in step 3.
                                                        Globals.Laboratory.AMR_EngineConfig.GuidelineYear = setting.ToInvariantInt();
                                                        break;

                                                    case "BREAKPOINT TYPES":
                                                        if (Globals.Laboratory.AMR_EngineConfig == null)
                                                        {
                                                            Globals.Laboratory.AMR_EngineConfig = new AMR_Engine.InterpretationConfiguration();
                                                        }
                                                        // The value is split at '|' and each item is
                                                        // trimmed, keeping the listed order. Example: "Human
                                                        // | Animal" gives the list Human, Animal.
                                                        Globals.Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = setting.Split('|')
                                                             .Select(item => item.ToString().Trim())
                                                             .ToList();
                                                        break;

                                                    case "SITES OF INFECTION":
                                                        if (Globals.Laboratory.AMR_EngineConfig == null)
                                                        {
                                                            Globals.Laboratory.AMR_EngineConfig = new AMR_Engine.InterpretationConfiguration();
                                                        }
                                                        Globals.Laboratory.AMR_EngineConfig.PrioritizedSitesOfInfection = setting.Split('|')
                                                           .Select(item => item.ToString().Trim())
                                                           .ToList();
                                                        break;

                                                    case "DISABLED SITES OF INFECTION":
                                                        if (Globals.Laboratory.AMR_EngineConfig == null)
                                                        {
                                                            Globals.Laboratory.AMR_EngineConfig = new AMR_Engine.InterpretationConfiguration();
                                                        }

                                                        // The whole list is replaced each time, so a
                                                        // repeated key keeps only its last value; the two
                                                        // list keys above behave the same way.
                                                        Globals.Laboratory.AMR_EngineConfig.DisabledSitesOfInfection = setting.Split('|')
                                                             .Select(item => item.ToString().Trim())
                                                             .ToList();
                                                        break;

                                                    case "USER-DEFINED BREAKPOINTS FILE":
                                                        if (Globals.Laboratory.AMR_EngineConfig == null)
                                                        {
                                                            Globals.Laboratory.AMR_EngineConfig = new AMR_Engine.InterpretationConfiguration();
                                                        }

                                                        // The path is stored trimmed even when the file
                                                        // cannot be loaded.
                                                        Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpointsFile = setting.Trim();

                                                        // Breakpoints are loaded only when the path is not
                                                        // empty and the file exists; File.Exists resolves a
                                                        // relative path against the current directory.
                                                        // Otherwise UserDefinedBreakpoints keeps its earlier
                                                        // value.
                                                        if (!string.IsNullOrEmpty(Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpointsFile) 
                                                        && File.Exists(Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpointsFile))
                                                        {
                                                            Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpoints 
                                                            = AMR_Engine.Breakpoint.LoadBreakpoints(Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpointsFile, false);
                                                        }
                                                        break;

                                                    default:
                                                        // An unknown key hands the line to section handling,
                                                        // which is how panel, profile, cluster, encryption
                                                        // and code-list settings reach their handlers.
                                                        proceed = false;
                                                        break;
                                                }
                                            }
                                        }

                                        // -----------------
                                        // ---- (2.4.3) sections read line by line -----
                                        // -----------------

                                        if (!proceed)
                                        {
                                            // Section handling runs for lines without '=', for
                                            // lines in the restricted list sections, and for lines
                                            // whose key was not recognized.
                                            switch (category.NullSafeUpperInvariant())
                                            {

                                                // -----------------
                                                // ---- (2.5) enumerated lists ------
                                                // -----------------

                                                case "[WARDS]":
                                                    // Wards are capped at 9999 entries; any later lines
                                                    // are ignored.
                                                    if (locationIndex + 1 < 10000)
                                                    {
                                                        // Up to 6 comma-separated columns are split: code,
                                                        // name, type, a fourth column that is not read,
                                                        // department and institution. A line with fewer than
                                                        // 6 columns is ignored.
                                                        ParseDelimitedLine(newLine, ",", true, ref numFields, ref value, 6);
                                                        if (numFields >= 6)
                                                        {
                                                            locationIndex = locationIndex + 1;
                                                            // The list is filled from index 1 and grows by one
                                                            // per ward, so index 0 stays empty and UBound equals
                                                            // the count.
                                                            Array.Resize(ref Globals.s_locations, locationIndex + 1);

                                                            ref var s_locIndex = ref Globals.s_locations[locationIndex];

                                                            s_locIndex.Initialize();
                                                            // DecodeCommaDelimited is applied to each stored
                                                            // column before it is saved.
                                                            s_locIndex.LocationCode = value[1].DecodeCommaDelimited();
                                                            s_locIndex.LocationName = value[2].DecodeCommaDelimited();
                                                            s_locIndex.LocationType = value[3].DecodeCommaDelimited();
                                                            s_locIndex.PatientDepartment = value[5].DecodeCommaDelimited();
                                                            s_locIndex.LocationInstitution = value[6].DecodeCommaDelimited();
                                                        }
                                                    }
                                                    break;

                                                case "[INSTITUTIONS]":
                                                    // Institutions are capped at 10000 entries, and each
                                                    // line needs at least a code and a text.
                                                    if (institutionIndex + 1 <= 10000)
                                                    {
                                                        ParseDelimitedLine(newLine, ",", true, ref numFields, ref value, 2);
                                                        if (numFields >= 2)
                                                        {
                                                            institutionIndex = institutionIndex + 1;
                                                            // Grows by one per institution from index 1. Step 13
                                                            // checks UBound to decide whether to add the default
                                                            // entries.
                                                            Array.Resize(ref Globals.s_institutions, institutionIndex + 1);

                                                            ref var s_institutionsIndex = ref Globals.s_institutions[institutionIndex];

                                                            s_institutionsIndex.Code = value[1].DecodeCommaDelimited();
                                                            s_institutionsIndex.Text = value[2].DecodeCommaDelimited();
                                                        }
                                                    }
                                                    break;

                                                case "[DEPARTMENTS]":
                                                case "[SERVICES]":
                                                    // Departments and services share one list, capped at
                                                    // 10000 entries.
                                                    if (departmentIndex < 10000)
                                                    {
                                                        ParseDelimitedLine(newLine, ",", true, ref numFields, ref value, 2);
                                                        if (numFields >= 2)
                                                        {
                                                            departmentIndex = departmentIndex + 1;
                                                            Array.Resize(ref Globals.s_departments, departmentIndex + 1);

                                                            ref var s_departmentsIndex = ref Globals.s_departments[departmentIndex];

                                                            s_departmentsIndex.Code = value[1].DecodeCommaDelimited();
                                                            s_departmentsIndex.Text = value[2].DecodeCommaDelimited();
                                                            // TextDisplay starts as a copy of the text and is
                                                            // refreshed again after truncation in step 13.
                                                            s_departmentsIndex.TextDisplay = s_departmentsIndex.Text;
                                                        }
                                                    }
                                                    break;

                                                case "[ANTIBIOTICS]":
                                                    // Every line in this section adds one antibiotic at
                                                    // the next index, whether or not it has all its
                                                    // columns.
                                                    listIndex = listIndex + 1;
                                                    Array.Resize(ref Globals.s_labDrugs, listIndex + 1);

                                                    // The new drug is initialized here and then replaced
                                                    // below by the result of Drug.ParseDrugCodeComplete.
                                                    Globals.s_labDrugs[listIndex].Initialize();

                                                    var tempArray = Globals.s_drugPanels;
                                                    // The panel table is rebuilt with one more column;
                                                    // its 21 rows cover panel groups 0 to 20.
                                                    Globals.s_drugPanels = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
                                                    if (tempArray != null)
                                                    {
                                                        // Array.Copy treats a 2-D array as one row-major
                                                        // run, so each old row is copied from offset row ×
                                                        // old width to offset row × new width, and the new
                                                        // last column stays 0. Example: with 3 old columns
                                                        // and 4 new, row 2 moves from offset 6 to offset 8.
                                                        for (int i = 0; i <= (tempArray.Length / tempArray.GetLength(1)) - 1; i++)
                                                            Array.Copy(tempArray, i * tempArray.GetLength(1), Globals.s_drugPanels, i * Globals.s_drugPanels.GetLength(1), Math.Min(tempArray.GetLength(1), Globals.s_drugPanels.GetLength(1)));
                                                    }

                                                    var tempNumeric = numeric;
                                                    // The working panel matrix is widened the same way,
                                                    // so entries read before this drug keep their rows
                                                    // and columns.
                                                    numeric = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
                                                    if (tempNumeric != null)
                                                    {
                                                        for (int i = 0; i <= (tempNumeric.Length / tempNumeric.GetLength(1)) - 1; i++)
                                                            Array.Copy(tempNumeric, i * tempNumeric.GetLength(1), numeric, i * numeric.GetLength(1), Math.Min(tempNumeric.GetLength(1), numeric.GetLength(1)));
                                                    }

                                                    tempArray = Globals.s_drugPanelsSelective;
                                                    Globals.s_drugPanelsSelective = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
                                                    if (tempArray != null)
                                                    {
                                                        for (int i = 0; i <= (tempArray.Length / tempArray.GetLength(1)) - 1; i++)
                                                            Array.Copy(tempArray, i * tempArray.GetLength(1), Globals.s_drugPanelsSelective, i * Globals.s_drugPanelsSelective.GetLength(1), Math.Min(tempArray.GetLength(1), Globals.s_drugPanelsSelective.GetLength(1)));
                                                    }

                                                    // The panel expert-rule array gets 21 entries, one
                                                    // per panel group.
                                                    Array.Resize(ref Globals.s_expertRulesAbxPanels, 21);

                                                    tempArray = Globals.s_profileDrugs;
                                                    // Profile rows cover groups 0 to 30: 0 is the
                                                    // automatic group, 1 to 20 are the standard groups,
                                                    // and groups above 20 are custom.
                                                    Globals.s_profileDrugs = new int[31, Information.UBound(Globals.s_labDrugs, 1) + 1];
                                                    if (tempArray != null)
                                                    {
                                                        for (int i = 0; i <= (tempArray.Length / tempArray.GetLength(1)) - 1; i++)
                                                            Array.Copy(tempArray, i * tempArray.GetLength(1), Globals.s_profileDrugs, i * Globals.s_profileDrugs.GetLength(1), Math.Min(tempArray.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
                                                    }

                                                    // profileIndex needs 31 entries, one per profile
                                                    // group. Resizing again to the same length keeps the
                                                    // counts already made.
                                                    Array.Resize(ref profileIndex, 31);
                                                    // unqa grows with the drug list so that its index
                                                    // stays equal to the drug number.
                                                    Array.Resize(ref unqa, Information.UBound(Globals.s_labDrugs, 1) + 1);

                                                    ParseDelimitedLine(newLine, ",", true, ref numFields, ref value, 5);

                                                    // Column 1 becomes the drug's field name after
                                                    // ValidateDBaseFieldName and upper-casing, and it is
                                                    // stored in unqa at the drug's index.
                                                    unqa[Information.UBound(Globals.s_labDrugs, 1)] = ValidateDBaseFieldName(value[1].NullSafeUpperInvariant());

                                                    // Column 2 is passed to Drug.ParseDrugCodeComplete
                                                    // together with the field name.
                                                    completeName = value[2];  // column 2, drug code
                                                    fHigh = 0f; fLow = 0f; fMeasure = 0f;
                                                    // Columns 3 to 5 are read only when present. Missing
                                                    // ones stay 0, and Val turns text with no leading
                                                    // number into 0.
                                                    if (numFields > 2)
                                                    {
                                                        fHigh = Convert.ToSingle(Conversion.Val(value[3]));
                                                        if (numFields > 3)
                                                        {
                                                            fLow = Convert.ToSingle(Conversion.Val(value[4]));
                                                            if (numFields > 4)
                                                            {
                                                                fMeasure = Convert.ToSingle(Conversion.Val(value[5]));
                                                            }
                                                        }
                                                    }

                                                    // The parsed drug replaces the entry just
                                                    // initialized, and its TestMethod decides below how
                                                    // columns 3 to 5 are used.
                                                    Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)] = Drug.ParseDrugCodeComplete(unqa[Information.UBound(Globals.s_labDrugs, 1)], completeName);

                                                    ref var drug = ref Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)];

                                                    // For test method 0, low is column 3 plus 1 and high
                                                    // is column 5 minus 1, with column 4 not read; a 0
                                                    // in a column means not given and keeps the bound at
                                                    // 0. Example: 14, 15, 19 give low 15 and high 18.
                                                    if (drug.TestMethod == 0)
                                                    {
                                                        if (fHigh == 0)
                                                        {
                                                            drug.LowBreakpointDefault = 0;
                                                        }
                                                        else
                                                        {
                                                            drug.LowBreakpointDefault = fHigh + 1;
                                                        }

                                                        if (fMeasure == 0)
                                                        {
                                                            drug.HighBreakpointDefault = 0;
                                                        }
                                                        else
                                                        {
                                                            drug.HighBreakpointDefault = fMeasure - 1;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // For other test methods, column 3 is the low
                                                        // default and column 4 the high one, taken as given;
                                                        // column 5 is not read. Example: 2, 8 give low 2 and
                                                        // high 8.
                                                        drug.LowBreakpointDefault = fHigh;
                                                        drug.HighBreakpointDefault = fLow;
                                                    }
                                                    break;

                                                case "[ANTIBIOTIC SPECIES-SPECIFIC BREAKPOINTS]":
                                                    // Columns are organism code, drug code, low value,
                                                    // high value, site of infection, host and breakpoint
                                                    // type; up to 7 are split.
                                                    ParseDelimitedLine(newLine, ",", true, ref numFields, ref value, 7);
                                                    // A line is kept only when its drug code is an
                                                    // antibiotic field and fewer than 10000 such
                                                    // breakpoints exist; other lines are dropped without
                                                    // notice. Codes that pass here but match no
                                                    // antibiotic in the list are reported in step 7.
                                                    if (IsAntibioticField(ValidateDBaseFieldName(value[2])) && numSpecialBr < 10000)
                                                    {
                                                        numSpecialBr = numSpecialBr + 1;
                                                        Array.Resize(ref Globals.s_configFileSpeciesSpecificBreakpoints, numSpecialBr + 1);

                                                        ref var specBreakpoint = ref Globals.s_configFileSpeciesSpecificBreakpoints[numSpecialBr];

                                                        // A '|' in any column stands for a comma, since
                                                        // commas separate the columns. "A|B" is stored as
                                                        // "A,B".
                                                        specBreakpoint.OrganismCode = DatabaseHelper.NullSafeString(value[1]).Replace("|", ",");
                                                        specBreakpoint.DrugCodeComplete = ValidateDBaseFieldName(DatabaseHelper.NullSafeString(value[2]).Replace("|", ","));
                                                        specBreakpoint.LowSpecial = Convert.ToSingle(Conversion.Val(DatabaseHelper.NullSafeString(value[3]).Replace("|", ",")));
                                                        specBreakpoint.HighSpecial = Convert.ToSingle(Conversion.Val(DatabaseHelper.NullSafeString(value[4]).Replace("|", ",")));

                                                        // A missing site column gives an empty site of
                                                        // infection.
                                                        if (numFields >= 5) specBreakpoint.SiteOfInfection = DatabaseHelper.NullSafeString(value[5]).Replace("|", ",");
                                                        else specBreakpoint.SiteOfInfection = string.Empty;

                                                        // The sixth character of the drug code selects how
                                                        // values are clamped. With D, a low value of 5 or
                                                        // less and a high value of 4 or less become 0, so
                                                        // low 6 stays 6 while low 5 becomes 0. With M or E,
                                                        // only negative values become 0. Other letters leave
                                                        // the values unchanged.
                                                        switch (Strings.Mid(specBreakpoint.DrugCodeComplete, 6, 1).NullSafeUpperInvariant())
                                                        {
                                                            case "D":
                                                                if (specBreakpoint.LowSpecial <= 5) specBreakpoint.LowSpecial = 0;
                                                                if (specBreakpoint.HighSpecial <= 4) specBreakpoint.HighSpecial = 0;
                                                                break;

                                                            case "M":
                                                            case "E":
                                                                if (specBreakpoint.LowSpecial < 0) specBreakpoint.LowSpecial = 0;
                                                                if (specBreakpoint.HighSpecial < 0) specBreakpoint.HighSpecial = 0;
                                                                break;
                                                        }

                                                        // Host is column 6 and breakpoint type is column 7.
                                                        // A missing type gives Human, and when column 6 is
                                                        // also absent the host is empty.
                                                        if (numFields >= 6)
                                                        {
                                                            specBreakpoint.Host = DatabaseHelper.NullSafeString(value[6]).Replace("|", ",");

                                                            if (numFields >= 7)
                                                            {
                                                                specBreakpoint.BreakpointType = DatabaseHelper.NullSafeString(value[7]).Replace("|", ",");
                                                            }
                                                            else
                                                            {
                                                                specBreakpoint.BreakpointType = "Human";
                                                            }
                                                        }
                                                        else
                                                        {
                                                            specBreakpoint.Host = string.Empty;
                                                            specBreakpoint.BreakpointType = "Human";
                                                        }
                                                    }
                                                    break;

                                                case "[ANTIBIOTIC PANELS]":
                                                    // Panel lines have the form "group = entries", and
                                                    // they arrive here because the group name is not a
                                                    // recognized key. option is the group name and
                                                    // setting is the comma list of per-drug entries.
                                                    nameComplex = option;
                                                    // At most one field per antibiotic is split, and
                                                    // entry i belongs to drug i in [ANTIBIOTICS] order,
                                                    // so that section must come first in the file.
                                                    ParseDelimitedLine(setting, ",", true, ref numFields, ref value, Information.UBound(Globals.s_labDrugs, 1));
                                                    // Starts true and is cleared only by an unknown
                                                    // group name below.
                                                    somethingFound = true;

                                                    // " sp." is removed before matching, so
                                                    // "Enterococcus sp." matches ENTEROCOCCUS. Each
                                                    // group maps to its row 1 to 20, and several
                                                    // spellings share a row.
                                                    switch (nameComplex.Replace(" sp.", string.Empty).NullSafeUpperInvariant())
                                                    {
                                                        case "GRAM POSITIVE":
                                                        case "STAPHYLOCOCCUS":
                                                        case "GRAM POSITIVE ORGANISMS":
                                                            resultIndex = 1;
                                                            break;
                                                        case "STREPTOCOCCUS":
                                                            resultIndex = 2;
                                                            break;
                                                        case "STREPTOCOCCUS PNEUMONIAE":
                                                            resultIndex = 3;
                                                            break;
                                                        case "STREPTOCOCCUS VIRIDANS":
                                                            resultIndex = 4;
                                                            break;
                                                        case "ENTEROCOCCUS":
                                                        case "ENTEROCOCCI":
                                                            resultIndex = 5;
                                                            break;
                                                        case "GRAM POSITIVE URINE":
                                                            resultIndex = 6;
                                                            break;
                                                        case "GRAM NEGATIVE":
                                                        case "GRAM NEGATIVE ORGANISMS":
                                                            resultIndex = 7;
                                                            break;
                                                        case "GRAM NEGATIVE URINE":
                                                            resultIndex = 8;
                                                            break;
                                                        case "SALMONELLA":
                                                            resultIndex = 9;
                                                            break;
                                                        case "SHIGELLA":
                                                            resultIndex = 10;
                                                            break;
                                                        case "PSEUDOMONAS":
                                                            resultIndex = 11;
                                                            break;
                                                        case "NON-FERMENTERS":
                                                            resultIndex = 12;
                                                            break;
                                                        case "HAEMOPHILUS":
                                                            resultIndex = 13;
                                                            break;
                                                        case "CAMPYLOBACTER":
                                                            resultIndex = 14;
                                                            break;
                                                        case "NEISSERIA GONORRHOEAE":
                                                            resultIndex = 15;
                                                            break;
                                                        case "NEISSERIA MENINGITIDIS":
                                                            resultIndex = 16;
                                                            break;
                                                        case "ANAEROBES":
                                                            resultIndex = 17;
                                                            break;
                                                        case "MYCOBACTERIA":
                                                            resultIndex = 18;
                                                            break;
                                                        case "FUNGI":
                                                            resultIndex = 19;
                                                            break;
                                                        case "PARASITES":
                                                            resultIndex = 20;
                                                            break;
                                                        default:
                                                            resultIndex = 0;
                                                            somethingFound = false;
                                                            break;
                                                    }

                                                    // An unknown group skips the line with continue, so
                                                    // nothing in the panel tables changes.
                                                    if (!somethingFound) continue;

                                                    for (int i = 1, loopTo2 = Information.UBound(Globals.s_labDrugs, 1); i <= loopTo2; i++)
                                                    {
                                                        // Drugs beyond the last split field get 0, meaning
                                                        // they are not in the panel.
                                                        if (value.Length - 1 < i)
                                                        {
                                                            numeric[resultIndex, i] = 0;
                                                        }
                                                        else
                                                        {
                                                            code = 0;
                                                            // An entry in parentheses gives the drug selective
                                                            // code 1, and one in square brackets gives code 2;
                                                            // the marks are removed before the number is read.
                                                            // Example: "(2)" gives selective code 1 and entry 2.
                                                            if (Strings.Left(value[i], 1) == "(" && Strings.Right(value[i], 1) == ")")
                                                            {
                                                                code = 1;
                                                                value[i] = Strings.Mid(value[i], 2, Strings.Len(value[i]) - 2);
                                                            }
                                                            else if (Strings.Left(value[i], 1) == "[" && Strings.Right(value[i], 1) == "]")
                                                            {
                                                                code = 2;
                                                                value[i] = Strings.Mid(value[i], 2, Strings.Len(value[i]) - 2);
                                                            }
                                                            // Selective codes are written only for drugs that
                                                            // have a split field.
                                                            Globals.s_drugPanelsSelective[resultIndex, i] = code;

                                                            // After the marks are removed, a blank entry gives
                                                            // 0, X in any case gives -1, and any other text
                                                            // gives its leading number through Val. Example: "3"
                                                            // gives 3 and "x" gives -1.
                                                            if (string.IsNullOrWhiteSpace(value[i]))
                                                            {
                                                                numeric[resultIndex, i] = 0;
                                                            }
                                                            else
                                                            {
                                                                if (value[i].Trim().ToUpperInvariant() == "X".ToUpperInvariant())
                                                                {
                                                                    numeric[resultIndex, i] = -1;
                                                                }
                                                                else
                                                                {
                                                                    numeric[resultIndex, i] = Convert.ToInt32(Conversion.Val(value[i]));
                                                                }
                                                            }
                                                        }
                                                    }

                                                    break;

                                                case "[ANTIBIOTIC PROFILES]":
                                                    otherNames = option;
                                                    // " sp." is removed, and the trimmed name is used
                                                    // both for matching and as the stored name of a
                                                    // custom group.
                                                    otherNames = otherNames.Replace(" sp.", string.Empty);
                                                    switch (otherNames.NullSafeUpperInvariant())
                                                    {
                                                        case "GRAM POSITIVE":
                                                        case "STAPHYLOCOCCUS":
                                                            profileGroup = 1;
                                                            break;
                                                        case "STREPTOCOCCUS":
                                                            profileGroup = 2;
                                                            break;
                                                        case "STREPTOCOCCUS PNEUMONIAE":
                                                            profileGroup = 3;
                                                            break;
                                                        case "STREPTOCOCCUS VIRIDANS":
                                                            profileGroup = 4;
                                                            break;
                                                        case "ENTEROCOCCUS":
                                                        case "ENTEROCOCCI":
                                                            profileGroup = 5;
                                                            break;
                                                        case "GRAM POSITIVE URINE":
                                                            profileGroup = 6;
                                                            break;
                                                        case "GRAM NEGATIVE":
                                                            profileGroup = 7;
                                                            break;
                                                        case "GRAM NEGATIVE URINE":
                                                            profileGroup = 8;
                                                            break;
                                                        case "SALMONELLA":
                                                            profileGroup = 9;
                                                            break;
                                                        case "SHIGELLA":
                                                            profileGroup = 10;
                                                            break;
                                                        case "PSEUDOMONAS":
                                                            profileGroup = 11;
                                                            break;
                                                        case "NON-FERMENTERS":
                                                            profileGroup = 12;
                                                            break;
                                                        case "HAEMOPHILUS":
                                                            profileGroup = 13;
                                                            break;
                                                        case "CAMPYLOBACTER":
                                                            profileGroup = 14;
                                                            break;
                                                        case "NEISSERIA GONORRHOEAE":
                                                            profileGroup = 15;
                                                            break;
                                                        case "NEISSERIA MENINGITIDIS":
                                                            profileGroup = 16;
                                                            break;
                                                        case "ANAEROBES":
                                                            profileGroup = 17;
                                                            break;
                                                        case "MYCOBACTERIA":
                                                            profileGroup = 18;
                                                            break;
                                                        case "FUNGI":
                                                            profileGroup = 19;
                                                            break;
                                                        case "PARASITES":
                                                            profileGroup = 20;
                                                            break;
                                                        default:
                                                            // A name that is not a standard group becomes a
                                                            // custom group numbered from 21, and its name is
                                                            // stored in s_profileNames. At most 9 custom groups,
                                                            // 21 to 29, are created in one read.
                                                            if (20 + nProf + 1 < 30)
                                                            {
                                                                nProf = nProf + 1;
                                                                profileGroup = 20 + nProf;
                                                                Globals.s_profileNames[profileGroup] = otherNames;
                                                            }

                                                            break;
                                                    }

                                                    // Drugs before '(' form the primary part, and drugs
                                                    // inside the parentheses are added after them.
                                                    // Example: "A, B (C)" gives the primary part "A, B",
                                                    // the extra part "C" and the combined list "A, B,C".
                                                    openPosition = Strings.InStr(setting, "(", CompareMethod.Binary);
                                                    if (openPosition != 0)
                                                    {
                                                        closePosition = Strings.InStr(openPosition, setting, ")", CompareMethod.Binary);
                                                        remainder = Strings.Left(setting, openPosition - 1).Trim();
                                                        profile = Strings.Mid(setting, openPosition + 1, closePosition - openPosition - 1).Trim();
                                                        drugCodeComplete = remainder + "," + profile;
                                                    }
                                                    else
                                                    {
                                                        // Without parentheses, the whole value is the
                                                        // primary list and also the combined list.
                                                        remainder = setting;
                                                        profile = string.Empty;
                                                        drugCodeComplete = remainder;
                                                    }

                                                    // The primary list is split on commas, empty items
                                                    // are dropped and the rest are trimmed; the number
                                                    // of items left becomes the group's primary drug
                                                    // count.
                                                    ParseDelimitedLine(remainder, ",", false, ref numFields, ref value);
                                                    value = value.Where(val => !string.IsNullOrEmpty(val)).Select(val => val.Trim()).ToArray();
                                                    numFields = value.Count();

                                                    // These span copies build an array one longer than
                                                    // the list, with an empty slot 0 and the drugs from
                                                    // index 1, matching the 1-based reads elsewhere.
                                                    // Example: [A, B] becomes [null, A, B].
                                                    var beg = new string[1];
                                                    var portion1 = beg;
                                                    var portion2 = value;
                                                    int offset = 0;
                                                    var result = new string[portion1.Length + portion2.Length];
                                                    var prefixSpan = new ReadOnlySpan<string>(portion1);
                                                    var resultSpan = new Span<string>(result);
                                                    prefixSpan.CopyTo(resultSpan.Slice(offset, prefixSpan.Length));
                                                    offset = offset + prefixSpan.Length;
                                                    var valuesSpan = new ReadOnlySpan<string>(portion2);
                                                    var resultSpan2 = new Span<string>(result);
                                                    valuesSpan.CopyTo(resultSpan2.Slice(offset, valuesSpan.Length));
                                                    offset = offset + valuesSpan.Length;
                                                    value = result;

                                                    // Example: "A, B (C)" gives a primary count of 2.
                                                    Globals.s_numProfileDrugsPrimary[profileGroup] = numFields;

                                                    // The combined list is split and shifted the same
                                                    // way. Its count becomes the total, 3 in the
                                                    // example, and the loop below walks it from index 1.
                                                    ParseDelimitedLine(drugCodeComplete, ",", false, ref numFields, ref value);
                                                    value = value.Where(val => !string.IsNullOrEmpty(val)).Select(val => val.Trim()).ToArray();
                                                    numFields = value.Count();

                                                    portion1 = beg;
                                                    portion2 = value;
                                                    offset = 0;
                                                    result = new string[portion1.Length + portion2.Length];
                                                    valuesSpan = new ReadOnlySpan<string>(portion1);
                                                    var resultSpan3 = new Span<string>(result);
                                                    valuesSpan.CopyTo(resultSpan3.Slice(offset, valuesSpan.Length));
                                                    offset = offset + valuesSpan.Length;
                                                    prefixSpan = new ReadOnlySpan<string>(portion2);
                                                    var resultSpan4 = new Span<string>(result);
                                                    prefixSpan.CopyTo(resultSpan4.Slice(offset, prefixSpan.Length));
                                                    offset = offset + prefixSpan.Length;
                                                    value = result;

                                                    Globals.s_numProfileDrugsTotal[profileGroup] = numFields;

                                                    for (int i = 1, loopTo3 = numFields; i <= loopTo3; i++)
                                                    {
                                                        proceed = false;
                                                        int drugNumber = 0;
                                                        for (int j = 1, loopTo4 = Information.UBound(Globals.s_labDrugs, 1); j <= loopTo4; j++)
                                                        {
                                                            // A profile drug is matched by exact comparison with
                                                            // the upper-cased names in unqa. The first match
                                                            // gives the drug number, and a drug with no match is
                                                            // skipped without notice.
                                                            if (value[i] == unqa[j])
                                                            {
                                                                proceed = true;
                                                                drugNumber = j;
                                                                break;
                                                            }
                                                        }

                                                        if (proceed == true)
                                                        {
                                                            // Matched drugs are appended to the group's row of
                                                            // s_profileDrugs in list order, so primary drugs
                                                            // come before the parenthesized ones.
                                                            profileIndex[profileGroup] = profileIndex[profileGroup] + 1;
                                                            Globals.s_profileDrugs[profileGroup, profileIndex[profileGroup]] = drugNumber;
                                                        }
                                                    }
                                                    break;

                                                case "[DATA FIELDS]":
                                                    // Columns are description, database name, length,
                                                    // type, category, host types and isolate listing; up
                                                    // to 7 are split.
                                                    ParseDelimitedLine(newLine, ",", true, ref numFields, ref value, 7);

                                                    // s_numLabDataFieldsWithoutAbx is a global counter,
                                                    // not a local one. The new field goes at its
                                                    // incremented value, and the field list grows by one
                                                    // per line.
                                                    Globals.s_numLabDataFieldsWithoutAbx = Globals.s_numLabDataFieldsWithoutAbx + 1;
                                                    Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);

                                                    ref var s_labDataIDescr = ref Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx];

                                                    s_labDataIDescr.Description = value[1];

                                                    // The database name is validated and upper-cased,
                                                    // which is the form the standard-field comparisons
                                                    // below and in step 17 use.
                                                    s_labDataIDescr.dbName = ValidateDBaseFieldName(value[2]).NullSafeUpperInvariant();
                                                    // Val turns a missing or non-numeric length into 0,
                                                    // which step 12 later replaces with 10.
                                                    s_labDataIDescr.dbLength = Convert.ToInt32(Conversion.Val(value[3]));

                                                    s_labDataIDescr.dbType = value[4].NullSafeUpperInvariant();
                                                    s_labDataIDescr.Category = value[5].NullSafeUpperInvariant();

                                                    // Fields named in ForceHiddenFields are put in the
                                                    // Hidden section, whatever category the file gives.
                                                    if (ForceHiddenFields.Contains(s_labDataIDescr.dbName))
                                                    {
                                                        if (s_labDataIDescr.Category != DataFieldSections.Hidden)
                                                        {
                                                            s_labDataIDescr.Category = DataFieldSections.Hidden;
                                                        }
                                                    }

                                                    // -----------------
                                                    // ---- (2.9.1) no code list dictionary ------
                                                    // -----------------

                                                    s_labDataIDescr.CodeList.DictListType = string.Empty;
                                                    // Every data field read here starts with no
                                                    // code-list dictionary settings.
                                                    s_labDataIDescr.CodeList.DictFileFormat = string.Empty;
                                                    s_labDataIDescr.CodeList.DictFieldNameDescription = string.Empty;
                                                    s_labDataIDescr.CodeList.DictFieldName = string.Empty;
                                                    s_labDataIDescr.CodeList.DictFilePath = string.Empty;
                                                    s_labDataIDescr.CodeList.DictFieldNameCalnevioCode = string.Empty;

                                                    // -----------------
                                                    // ---- (2.9.2) host types column ------
                                                    // -----------------
                                                    proceed = (numFields >= 6);
                                                    // With a host-types column, each of the four kinds
                                                    // is set by its word appearing anywhere in the
                                                    // column, in any case. Without that column, the
                                                    // field applies to all four kinds.
                                                    if (proceed)
                                                    {
                                                        otherNames = value[6].NullSafeUpperInvariant();
                                                        s_labDataIDescr.Human = otherNames.Contains("HUMAN");
                                                        s_labDataIDescr.Animal = otherNames.Contains("ANIMAL");
                                                        s_labDataIDescr.Food = otherNames.Contains("FOOD");
                                                        s_labDataIDescr.Environment = otherNames.Contains("ENVIRONMENT");
                                                    }
                                                    else
                                                    {
                                                        s_labDataIDescr.Human = true;
                                                        s_labDataIDescr.Animal = true;
                                                        s_labDataIDescr.Food = true;
                                                        s_labDataIDescr.Environment = true;
                                                    }


                                                    // -----------------
                                                    // ---- (2.9.3) isolate listing column ------
                                                    // -----------------

                                                    isolateListingFound = (numFields >= 7);
                                                    // Only INCLUDE, in any case, marks the field for
                                                    // isolate listings. The flag is overwritten on every
                                                    // data-field line, so after the loop it tells
                                                    // whether the last such line had seven columns.
                                                    if (isolateListingFound)
                                                    {
                                                        s_labDataIDescr.IsolateListing = value[7].NullSafeUpperInvariant() == "INCLUDE";
                                                    }

                                                    // -----------------
                                                    // ---- (2.9.4) convenient names for some fields ------
                                                    // -----------------

                                                    ref var s_labDataIDescr2 = ref Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx];

                                                    // Exact, case-sensitive descriptions are replaced by
                                                    // the names used elsewhere in the program; for
                                                    // example, Ward becomes Location.
                                                    switch (s_labDataIDescr2.Description)
                                                    {
                                                        case "Patient ID":
                                                        case "Patient number":
                                                            s_labDataIDescr2.Description = "Identification number";
                                                            break;

                                                        case "Data dntry date":
                                                            s_labDataIDescr2.Description = "Date of data entry";
                                                            break;

                                                        case "Specimen type number":
                                                        case "Specimen code":
                                                            s_labDataIDescr2.Description = "Specimen type (Numeric)";
                                                            break;

                                                        case "Ward":
                                                            s_labDataIDescr2.Description = "Location";
                                                            break;

                                                        case "Patient type":
                                                            s_labDataIDescr2.Description = "Age category";
                                                            break;

                                                        case "Reason for specimen":
                                                            s_labDataIDescr2.Description = "Reason";
                                                            break;
                                                    }

                                                    if (proceed == true)
                                                    {
                                                        // When the line had a host-types column, proceed is
                                                        // still true here, and continue skips the category
                                                        // mapping below. Only lines with five or fewer
                                                        // columns reach it.
                                                        continue; // next
                                                    }

                                                    // ------------------
                                                    // ---- (2.9.5) standard category menu names ------
                                                    // ------------------

                                                    switch (s_labDataIDescr2.Category.NullSafeUpperInvariant())
                                                    {
                                                        // Maps the older category names to DataFieldSections
                                                        // values. Other names are kept and checked again in
                                                        // step 12.
                                                        case "PATIENT INFO":
                                                            s_labDataIDescr2.Category = DataFieldSections.Origin;
                                                            break;
                                                        case "SPECIMEN INFO":
                                                            s_labDataIDescr2.Category = DataFieldSections.Specimen;
                                                            break;
                                                        case "RESULT INFO":
                                                            s_labDataIDescr2.Category = DataFieldSections.Microbiology;
                                                            break;
                                                        case "OTHER INFO":
                                                            s_labDataIDescr2.Category = DataFieldSections.Other;
                                                            break;
                                                    }

                                                    // -------------------
                                                    // ---- (2.9.6) categories of some standard fields ------
                                                    // -------------------

                                                    switch (s_labDataIDescr2.dbName)
                                                    {
                                                        // Patterns with when compare dbName against values
                                                        // that are not compile-time constants. The ward,
                                                        // department, institution and ward-type fields go to
                                                        // Location, and the comment field goes to Other.
                                                        case var ward when ward == CommonFields.Location.Ward:
                                                        case var department when department == CommonFields.Location.Department:
                                                        case var institution when institution == CommonFields.Location.Institution:
                                                        case var wardType when wardType == CommonFields.Location.WardType:
                                                            s_labDataIDescr2.Category = DataFieldSections.Location;
                                                            break;

                                                        case var comment when comment == CommonFields.Other.Comment:
                                                            s_labDataIDescr2.Category = DataFieldSections.Other;
                                                            break;
                                                    }
                                                    break;

                                                case "[CODE LIST]":
                                                    // Code-list lines without a recognized key are
                                                    // copied to the temporary file. Headers and blank
                                                    // lines are written there elsewhere, and
                                                    // ReadValidCodes reads them all in step 16.
                                                    validEntries.WriteLine(newLine);
                                                    break;

                                                // -----------------
                                                // ---- (2.13) cluster settings from configuration file ------
                                                // -----------------

                                                case "[ADDITIONAL CLUSTER FIELDS]":

                                                    // These keys are written without spaces and are
                                                    // matched only inside this section, since they are
                                                    // not in the main key switch.
                                                    switch (option.NullSafeUpperInvariant())
                                                    {
                                                        case "WARD2DAYSPRIOR":
                                                            Globals.Laboratory.ClusterWard2DaysPriorField = setting;
                                                            break;
                                                        case "SECONDARYPATIENTID":
                                                            Globals.Laboratory.ClusterSecondaryPatientIDField = setting;
                                                            break;
                                                        case "ISOLATEID":
                                                            Globals.Laboratory.ClusterIsolateIDField = setting;
                                                            break;
                                                        case "ISOLATEIDVARIESONREFINALIZATION":
                                                            // A value other than true or false throws and ends
                                                            // the read with false.
                                                            Globals.Laboratory.ClusterIsolateIDVariesOnRefinalization = bool.Parse(setting);
                                                            break;
                                                        case "ENCOUNTERID":
                                                            Globals.Laboratory.ClusterEncounterIDField = setting;
                                                            break;
                                                        case "ORIGINALINSTITUTIONCODE":
                                                            Globals.Laboratory.ClusterOriginalInstitutionCode = setting;
                                                            break;
                                                    }
                                                    break;

                                                // -----------------
                                                // ---- (2.14) encryption settings from configuration file ------
                                                // -----------------

                                                case "[ENCRYPTION SETTINGS]":

                                                    // Encryption keys apply only inside this section.
                                                    // Every bool.Parse and int.Parse here throws on a
                                                    // malformed value and ends the read with false.
                                                    switch (option.NullSafeUpperInvariant())
                                                    {
                                                        case "HEXADECIMAL PROTECTED VALUE":
                                                            Globals.Laboratory.EncryptionSettings.HexadecimalProtectedValue = bool.Parse(setting);
                                                            break;

                                                        case "AGE PROTECTION":
                                                            Globals.Laboratory.EncryptionSettings.AgeProtection = setting.Trim();
                                                            break;

                                                        case "DATE OF BIRTH PROTECTION":
                                                            Globals.Laboratory.EncryptionSettings.DateOfBirthProtection = setting.Trim();
                                                            break;

                                                        case "OTHER DATE PROTECTION":
                                                            Globals.Laboratory.EncryptionSettings.OtherDateProtection = setting.Trim();
                                                            break;

                                                        case "ADD OR SUBTRACT DAYS":
                                                            Globals.Laboratory.EncryptionSettings.AddOrSubtractDays = bool.Parse(setting);
                                                            break;

                                                        case "ADD DAYS":
                                                            Globals.Laboratory.EncryptionSettings.AddDays = bool.Parse(setting);
                                                            break;

                                                        case "SHIFT DAYS":
                                                            Globals.Laboratory.EncryptionSettings.ShiftDays = int.Parse(setting);
                                                            break;

                                                        case "ENCRYPTED FIELDS":
                                                            var encryptionSettings_E = Globals.Laboratory.EncryptionSettings;
                                                            // The comma list is trimmed into a set, so a name
                                                            // listed twice is kept once. DELETED FIELDS below
                                                            // works the same way.
                                                            var encryptedFields = new HashSet<string>();
                                                            foreach (var field in setting.Split(',').Select(name => name.Trim()))
                                                            {
                                                                encryptedFields.Add(field);
                                                            }
                                                            encryptionSettings_E.EncryptedFields = encryptedFields;
                                                            break;

                                                        case "DELETED FIELDS":
                                                            var encryptionSettings_D = Globals.Laboratory.EncryptionSettings;
                                                            var deletedFields = new HashSet<string>();
                                                            foreach (var field in setting.Split(',').Select(name => name.Trim()))
                                                            {
                                                                deletedFields.Add(field);
                                                            }
                                                            encryptionSettings_D.DeletedFields = deletedFields;
                                                            break;

                                                        case "ENCRYPTED SECRET WORD CIPHERTEXT":
                                                            // The stored value is the result of
                                                            // SecretWordProtection.DecryptSecretWord on the
                                                            // trimmed ciphertext; the ciphertext itself is not
                                                            // kept.
                                                            Globals.Laboratory.EncryptionSettings.SecretWord = SecretWordProtection.DecryptSecretWord(setting.Trim());
                                                            break;

                                                        case "ENCRYPTED FIELD LENGTH":
                                                            Globals.Laboratory.EncryptionSettings.EncryptedFieldLength = int.Parse(setting);
                                                            break;

                                                        case "INCLUDE UNDERSCORES":
                                                            Globals.Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue = bool.Parse(setting);
                                                            break;
                                                    }
                                                    break;

                                                case "[CODE LIST SETTINGS]":

                                                    switch (option.NullSafeUpperInvariant())
                                                    {
                                                        case "FILE ORIGIN":
                                                            // When this key is absent or empty, step 18 sets the
                                                            // origin to ANSI and derives a code page.
                                                            Globals.Laboratory.CodeListFileOrigin = setting.Trim();
                                                            break;

                                                        case "CODE PAGE":
                                                            // The code page is stored as an integer. Step 18
                                                            // overwrites it whenever FILE ORIGIN is left empty.
                                                            Globals.Laboratory.CodeListCodePage = setting.Trim().ToInvariantInt();
                                                            break;
                                                    }
                                                    break;

                                                default:
                                                    break;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Blank lines matter only in code-list sections, where
                                        // they are copied to the temporary file so that they also
                                        // reach ReadValidCodes.
                                        switch (category.NullSafeUpperInvariant())
                                        {

                                            // -----------------
                                            // ---- (2.12) blank lines of code lists ------
                                            // -----------------

                                            case "[CODE LIST]":
                                                validEntries.WriteLine(newLine);
                                                break;
                                        }
                                    }
                                }

                            }
                        }
                    }
                }

                // ---------------------------------
                // ---- (3) interpretation engine defaults ------
                // ---------------------------------

                var defaultConfiguration = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();

                // If no engine key appeared, the full default configuration is used. Otherwise
                // only a guideline year of 0 is taken from the default.
                if (Globals.Laboratory.AMR_EngineConfig == null)
                {
                    Globals.Laboratory.AMR_EngineConfig = defaultConfiguration;
                }
                else if (Globals.Laboratory.AMR_EngineConfig.GuidelineYear == 0)
                {
                    Globals.Laboratory.AMR_EngineConfig.GuidelineYear = defaultConfiguration.GuidelineYear;
                }

                // UpdateSitesOfInfection runs on whichever configuration was kept, after all site
                // keys have been read.
                Globals.Laboratory.AMR_EngineConfig.UpdateSitesOfInfection();

                // Runs after the whole antibiotic list is known, so every drug read from the file
                // is passed in.
                GetDrugInformation(ref Globals.s_labDrugs);

                // -------------------------------------------------------------------------
                // -- (4) empty panels take the panel of their parent group --
                // -------------------------------------------------------------------------

                if (!modifyLab)
                {
                    // Skipped when modifyLab is true, so the panels are left exactly as
                    // configured.
                    for (int i = 1; i <= 20; i++)
                    {
                        // Rows 2 to 6 inherit from row 1, rows 8, 9, 10, 13 and 14 from row 7, and
                        // row 12 from row 11; rows 1, 7, 11 and 15 to 20 never inherit. For
                        // example, an empty Streptococcus row 2 takes the Gram positive row 1.
                        switch (i)
                        {
                            case 1:
                                proceed = false;
                                break;
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                proceed = true;
                                parentPanel = 1;
                                break;
                            case 7:
                                proceed = false;
                                break;
                            case 8:
                            case 9:
                            case 10:
                            case 13:
                            case 14:
                                proceed = true;
                                parentPanel = 7;
                                break;
                            case 11:
                                proceed = false;
                                break;
                            case 12:
                                proceed = true;
                                parentPanel = 11;
                                break;
                            default:
                                proceed = false;
                                break;
                        }

                        if (proceed)
                        {
                            found = false;
                            for (int j = 1, end = Information.UBound(Globals.s_labDrugs, 1); j <= end; j++)
                            {
                                // A row counts as filled if any drug has a nonzero entry,
                                // including -1 for X, so a row holding only X marks is not
                                // replaced.
                                if (numeric[i, j] != 0)
                                {
                                    found = true;
                                    break;
                                }
                            }

                            if (!found)
                            {
                                // Copies the parent's raw entries, including -1 and ordering
                                // numbers, before step 5 numbers the rows. The selective codes in
                                // s_drugPanelsSelective are not copied.
                                for (int j = 1, end = Information.UBound(Globals.s_labDrugs, 1); j <= end; j++)
                                {
                                    numeric[i, j] = numeric[parentPanel, j];
                                }
                            }
                        }
                    }
                }

                // --------------
                // ---- (5) rationalize so that 1,2,... are replaced by pannel number ------
                // --------------

                for (int i = 1; i <= Globals.s_numPanels; i++)
                {
                    // Turns each panel row, up to s_numPanels, into s_drugPanels, which gives each
                    // drug in the panel a running number and 0 to drugs not in it.
                    somethingFound = false;

                    resultIndex = 0;
                    for (int j = 1, end = Information.UBound(Globals.s_labDrugs, 1); j <= end; j++)
                    {
                        // Any entry above 1 means the file gave an explicit order. A row holding
                        // only 0, 1 and -1 is numbered by drug position instead.
                        if (numeric[i, j] > 1)
                        {
                            somethingFound = true;
                            break;
                        }
                    }

                    if (!somethingFound)
                    {
                        // Every nonzero entry, -1 included, gets the next number in drug order.
                        // Example: entries 1, 0, -1, 1 give 1, 0, 2, 3.
                        for (int j = 1, loopTo10 = Information.UBound(Globals.s_labDrugs, 1); j <= loopTo10; j++)
                        {
                            if (numeric[i, j] == 0)
                            {
                                Globals.s_drugPanels[i, j] = 0;
                            }
                            else
                            {
                                resultIndex = resultIndex + 1;
                                Globals.s_drugPanels[i, j] = resultIndex;
                            }
                        }
                    }
                    else
                    {
                        // For each order value j from 1 upwards, the first drug whose entry equals
                        // j gets the next number, so gaps and repeats in the given order collapse.
                        // Example: entries 3, 1, 0, 2, 1 give drug 2 number 1, drug 4 number 2 and
                        // drug 1 number 3.
                        for (int j = 1, end = Information.UBound(Globals.s_labDrugs, 1); j <= end; j++)
                        {
                            for (int k = 1, end2 = Information.UBound(Globals.s_labDrugs, 1); k <= end2; k++)
                            {
                                if (numeric[i, k] == j)
                                {
                                    resultIndex = resultIndex + 1;
                                    Globals.s_drugPanels[i, k] = resultIndex;
                                    break;
                                }
                            }
                        }

                        // Positive entries left unnumbered by the ordered pass, such as the second
                        // of two equal values, are numbered after it in drug order; in the example
                        // above, drug 5 gets 4. Entries of -1 are not numbered in this branch.
                        for (int j = 1, end = Information.UBound(Globals.s_labDrugs, 1); j <= end; j++)
                        {
                            if (numeric[i, j] > 0)
                            {
                                if (Globals.s_drugPanels[i, j] == 0)
                                {
                                    resultIndex = resultIndex + 1;
                                    Globals.s_drugPanels[i, j] = resultIndex;
                                }
                            }
                        }
                    }
                }

                // -------------
                // ---- (6) fill in automatic group ------
                // -------------

                if (Information.UBound(Globals.s_labDrugs, 1) >= 8)
                {
                    // Group 0 is the automatic profile of all antibiotics in list order, and at
                    // most the first 8 count as primary. Example: 12 antibiotics give 8 primary,
                    // 12 total, and columns 1 to 12 holding drug numbers 1 to 12.
                    Globals.s_numProfileDrugsPrimary[0] = 8;
                }
                else
                {
                    Globals.s_numProfileDrugsPrimary[0] = Information.UBound(Globals.s_labDrugs, 1);
                }

                Globals.s_numProfileDrugsTotal[0] = Information.UBound(Globals.s_labDrugs, 1);
                // Column i of group 0 holds drug i, so this row always follows the [ANTIBIOTICS]
                // order.
                for (int i = 1, end = Globals.s_numProfileDrugsTotal[0]; i <= end; i++)
                {
                    Globals.s_profileDrugs[0, i] = i;
                }

                // -------------
                // ---- (7) update special breakpoints table ------
                // -------------

                missedList = string.Empty;
                // Links each species-specific breakpoint to its antibiotic by comparing
                // DrugCodeComplete with the names in unqa. DrugNumber is set to the first match.
                for (int i = 1, end = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1); i <= end; i++)
                {
                    found = false;
                    {
                        ref var specBreakpoint = ref Globals.s_configFileSpeciesSpecificBreakpoints[i];

                        for (int j = 1, end2 = Information.UBound(Globals.s_labDrugs, 1); j <= end2; j++)
                        {
                            if (specBreakpoint.DrugCodeComplete == unqa[j])
                            {
                                found = true;
                                specBreakpoint.DrugNumber = j;
                                break;
                            }
                        }
                    }

                    if (!found)
                    {
                        // Unmatched drug codes are joined with ", " in the order the breakpoints
                        // were read.
                        if (string.IsNullOrEmpty(missedList))
                        {
                            missedList = Globals.s_configFileSpeciesSpecificBreakpoints[i].DrugCodeComplete;
                        }
                        else
                        {
                            missedList = missedList + ", " + Globals.s_configFileSpeciesSpecificBreakpoints[i].DrugCodeComplete;
                        }
                    }
                }

                if (!string.IsNullOrEmpty(missedList))
                {
                    // The message places the list between two resource texts, separated by blank
                    // lines.
                    resultString = TorroTec.TorroTec_Resources.Resources.TheFollowingAntibioticsWereNotFoundInTheLocalAntibioticList;
                    resultString = resultString + "\r\n\r\n" + missedList;
                    resultString = resultString + "\r\n\r\n" + TorroTec.TorroTec_Resources.Resources.ReviewTheAntibioticListAndBreakpoints;

                    // Shown only outside batch mode; in batch mode the list is discarded without
                    // notice.
                    if (Globals.s_batchMode == false)
                    {
                        Interaction.MsgBox(resultString);
                    }
                }

                // -------------
                // ---- (8) read fixed ------
                // -------------

                Globals.s_ifUseExpertRulesDataEntry = true;

                // Each expert-rule section is read from the same configuration file by
                // ReadExpertRules, which takes all arguments by reference. The file name is copied
                // to a local so it can be passed that way, and it is written back afterwards.
                string configFile_ExpertRulesAbxReporting = Globals.Laboratory.ConfigurationFile,
                       dataFormat_ExpertRulesAbxReporting = DataFileFormats.Text,
                       configSection_ExpertRulesAbxReporting = "SELECTIVE ANTIBIOTIC REPORTING RULES",
                       missedList_ExpertRulesAbxReporting = string.Empty;
                bool ifToBeIncluded_ExpertRulesAbxReporting = true;

                // Rules from the SELECTIVE ANTIBIOTIC REPORTING RULES section fill
                // s_expertRulesAbxReporting.
                modAnalysisRoutines.ExpertRules.ReadExpertRules(ref Globals.s_applicationConfigPath,
                                                                ref configFile_ExpertRulesAbxReporting,
                                                                ref dataFormat_ExpertRulesAbxReporting,
                                                                ref configSection_ExpertRulesAbxReporting,
                                                                ref Globals.s_expertRulesAbxReporting,
                                                                ref missedList_ExpertRulesAbxReporting,
                                                                ref ifToBeIncluded_ExpertRulesAbxReporting);
                // The value returned through the reference becomes the configuration file name for
                // the next section read.
                Globals.Laboratory.ConfigurationFile = configFile_ExpertRulesAbxReporting;

                // -------------
                // ---- (9) alert 2 ------
                // -------------

                string configFile_ExpertRulesAbxInterpretation = Globals.Laboratory.ConfigurationFile,
                       dataFormat_ExpertRulesAbxInterpretation = DataFileFormats.Text,
                       configSection_ExpertRulesAbxInterpretation = "MODIFY ANTIBIOTIC INTERPRETATIONS",
                       missedList_ExpertRulesAbxInterpretation = string.Empty;
                bool ifToBeIncluded_ExpertRulesAbxInterpretation = true;

                modAnalysisRoutines.ExpertRules.ReadExpertRules(ref Globals.s_applicationConfigPath,
                                                                ref configFile_ExpertRulesAbxInterpretation,
                                                                ref dataFormat_ExpertRulesAbxInterpretation,
                                                                ref configSection_ExpertRulesAbxInterpretation,
                                                                ref Globals.s_expertRulesAbxInterpretation,
                                                                ref missedList_ExpertRulesAbxInterpretation,
                                                                ref ifToBeIncluded_ExpertRulesAbxInterpretation);
                Globals.Laboratory.ConfigurationFile = configFile_ExpertRulesAbxInterpretation;

                // With dynamic breakpoints, entries 1 to 5 of the interpretation rules are
                // examined. Each enabled rule whose English description is one of the five known
                // names adds the engine's rule name.
                if (Globals.Laboratory.UseDynamicBreakpoints)
                {
                    Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules = new List<string>();

                    for (int i = 1; i <= 5; i++)
                    {
                        if (Globals.s_expertRulesAbxInterpretation[i].RuleEnabled)
                        {
                            string enabledRuleString = string.Empty;

                            switch (Globals.s_expertRulesAbxInterpretation[i].RuleDescriptionEnglish)
                            {
                                case "MRS":
                                    enabledRuleString = "MRS";
                                    break;
                                case "ESBL-CONFIRMED":
                                    enabledRuleString = "ESBL-CONFIRMED";
                                    break;
                                case "ESBL-AMPC-PROBABLE":
                                    enabledRuleString = "ESBL-AMPC-PROBABLE";
                                    break;
                                case "BLNAR-HFLU":
                                    enabledRuleString = "BLNAR-HFLU";
                                    break;
                                // The only entry whose engine name differs from its description.
                                case "INDUC_CLI":
                                    enabledRuleString = "ICR";
                                    break;
                            }

                            if (!string.IsNullOrEmpty(enabledRuleString))
                            {
                                Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules.Add(enabledRuleString);
                            }
                        }
                    }

                    // An empty list is replaced by null, so the engine configuration holds null
                    // rather than an empty list when no known rule is enabled.
                    if (Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules.Count == 0)
                    {
                        Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules = null;
                    }
                }

                // -------------
                // ---- (10) alert 3 ------
                // -------------

                string configFile_ExpertRulesUserDef = Globals.Laboratory.ConfigurationFile,
                       dataFormat_ExpertRulesUserDef = DataFileFormats.Text,
                       configSection_ExpertRulesUserDef = "USER-DEFINED ALERTS",
                       missedList_ExpertRulesUserDef = string.Empty;
                bool ifToBeIncluded_ExpertRulesUserDef = true;

                // The USER-DEFINED ALERTS section fills s_expertRulesUserDefined, read after the
                // interpretation rules and before the predefined ones.
                modAnalysisRoutines.ExpertRules.ReadExpertRules(ref Globals.s_applicationConfigPath,
                                                                ref configFile_ExpertRulesUserDef,
                                                                ref dataFormat_ExpertRulesUserDef,
                                                                ref configSection_ExpertRulesUserDef,
                                                                ref Globals.s_expertRulesUserDefined,
                                                                ref missedList_ExpertRulesUserDef,
                                                                ref ifToBeIncluded_ExpertRulesUserDef);
                Globals.Laboratory.ConfigurationFile = configFile_ExpertRulesUserDef;

                // -------------
                // ---- (11) read a set of fixed rules ------
                // -------------

                ReadPredefinedExpertRules();

                // -------------
                // ---- (12) investigate disk data definitions ------
                // -------------

                DefineAntibioticFields();

                // FindStandardFields runs after DefineAntibioticFields and before the truncation
                // in step 13, which reads the field positions it records.
                coreFields.FindStandardFields(Globals.s_labDataFields, 1);

                for (int i = 1, end = Information.UBound(Globals.s_labDataFields, 1); i <= end; i++)
                {
                    ref var s_labDataIDescr = ref Globals.s_labDataFields[i];

                    // A data field whose length column was missing or non-numeric has length 0
                    // from Val and gets 10. Any type other than text, date or antibiotic becomes
                    // text.
                    if (s_labDataIDescr.dbLength == 0) s_labDataIDescr.dbLength = 10;

                    if (!(s_labDataIDescr.dbType == FieldTypes.Text ||
                          s_labDataIDescr.dbType == FieldTypes.Date_ ||
                          s_labDataIDescr.dbType == FieldTypes.Antibiotic))
                    {
                        s_labDataIDescr.dbType = FieldTypes.Text;
                    }

                    string fieldCategory = Globals.s_labDataFields[i].Category;

                    // Any category outside the known sections, including a menu name not mapped in
                    // step 2.9.5, becomes Other.
                    if (!(fieldCategory == DataFieldSections.Hidden ||
                          fieldCategory == DataFieldSections.Origin ||
                          fieldCategory == DataFieldSections.Location ||
                          fieldCategory == DataFieldSections.Specimen ||
                          fieldCategory == DataFieldSections.Microscopy ||
                          fieldCategory == DataFieldSections.Microbiology ||
                          fieldCategory == DataFieldSections.Other ||
                          fieldCategory == DataFieldSections.Disease ||
                          fieldCategory == DataFieldSections.Farm ||
                          fieldCategory == DataFieldSections.Treatment ||
                          fieldCategory == DataFieldSections.RiskFactors))
                    {
                        s_labDataIDescr.Category = DataFieldSections.Other;
                    }
                }

                // --------------
                // ---- (13) truncate the entries in the table so the field lengths do not exceed the database ------
                // --------------

                for (int i = 1, end = Information.UBound(Globals.s_locations, 1); i <= end; i++)
                {
                    ref var s_locResult = ref Globals.s_locations[i];

                    // Location codes and their related columns are cut to the database length of
                    // the matching core field and then trimmed. Example: with a location field
                    // length of 6, an 8-character code keeps its first 6 characters.
                    s_locResult.LocationCode = Strings.Left(s_locResult.LocationCode, Globals.s_labDataFields[coreFields.Location].dbLength).Trim();
                    // Names are capped at 100 characters, independent of any field length.
                    s_locResult.LocationName = Strings.Left(s_locResult.LocationName, 100).Trim();
                    s_locResult.LocationType = Strings.Left(s_locResult.LocationType, Globals.s_labDataFields[coreFields.LocationType].dbLength).Trim();
                    s_locResult.PatientDepartment = Strings.Left(s_locResult.PatientDepartment, Globals.s_labDataFields[coreFields.Department].dbLength).Trim();
                    s_locResult.LocationInstitution = Strings.Left(s_locResult.LocationInstitution, Globals.s_labDataFields[coreFields.Institution].dbLength).Trim();
                }

                // With no [INSTITUTIONS] lines, two default entries are built at indexes 1 and 2:
                // the laboratory's own code in lower case with its name, and a catch-all entry.
                if (Information.UBound(Globals.s_institutions, 1) == 0)
                {
                    Globals.s_institutions = new CodeText[3];

                    ref var institutionsIndex = ref Globals.s_institutions[1];

                    // Uses the laboratory code set before the loop and the name from LABORATORY
                    // NAME, if that key was read.
                    institutionsIndex.Code = Globals.Laboratory.LaboratoryCode.NullSafeLowerInvariant();
                    institutionsIndex.Text = Globals.Laboratory.LaboratoryName;

                    ref var institutionsIndex2 = ref Globals.s_institutions[2];

                    institutionsIndex2.Code = "oth";
                    institutionsIndex2.Text = "Other";
                }

                for (int i = 1, end = Information.UBound(Globals.s_institutions, 1); i <= end; i++)
                {
                    ref var s_institutionsIndex = ref Globals.s_institutions[i];

                    // Institution codes, including the defaults, are cut to the institution
                    // field's database length.
                    s_institutionsIndex.Code = Strings.Left(s_institutionsIndex.Code, Globals.s_labDataFields[coreFields.Institution].dbLength).Trim();
                    s_institutionsIndex.Text = Strings.Left(s_institutionsIndex.Text, 100).Trim();
                }

                for (int i = 1, end = Information.UBound(Globals.s_departments, 1); i <= end; i++)
                {
                    ref var s_deptR = ref Globals.s_departments[i];

                    s_deptR.Code = Strings.Left(s_deptR.Code, Globals.s_labDataFields[coreFields.Department].dbLength).Trim();
                    s_deptR.Text = Strings.Left(s_deptR.Text, 100).Trim();
                    // TextDisplay is copied again after truncation so that it matches the
                    // shortened text.
                    s_deptR.TextDisplay = s_deptR.Text;
                }

                // --------------
                // ---- (16) dictionaries ------
                // --------------

                string temporaryFilesPath = Globals.TemporaryFilesPath;
                string mdbFileName = Globals.TempFileValidEntriesSession;
                // ReadValidCodes reads the code-list lines written to the temporary file during
                // the pass. The writer was closed when its using block ended, so the file is
                // complete here.
                ReadValidCodes(ref temporaryFilesPath, ref mdbFileName);


                // -------
                // -- (17) specify defaults for report format and query format ------
                // -------

                if (!reportBegin)
                {
                    // Runs only when no BEGIN REPORT key was read.
                    DefineDefaultClinicalReportFormat();
                }

                // Without any HEADING TEXT line, the heading has four lines at indexes 1 to 4: the
                // laboratory name followed by three empty lines, all centred with default fonts.
                if (alertsBegin == false)
                {
                    Globals.s_clinicalReportFormat.ReportHeading = new string[5];
                    Globals.s_clinicalReportFormat.ReportHeading[1] = Globals.Laboratory.LaboratoryName;
                    Globals.s_clinicalReportFormat.ReportHeading[2] = string.Empty;
                    Globals.s_clinicalReportFormat.ReportHeading[3] = string.Empty;
                    Globals.s_clinicalReportFormat.ReportHeading[4] = string.Empty;

                    Globals.s_clinicalReportFormat.ReportHeadingAlignment = new int[5];
                    // Alignment 1 is centre, the same code a heading line with an empty alignment
                    // field gets.
                    Globals.s_clinicalReportFormat.ReportHeadingAlignment[1] = 1;
                    Globals.s_clinicalReportFormat.ReportHeadingAlignment[2] = 1;
                    Globals.s_clinicalReportFormat.ReportHeadingAlignment[3] = 1;
                    Globals.s_clinicalReportFormat.ReportHeadingAlignment[4] = 1;

                    Globals.s_clinicalReportFormat.ReportHeadingFont = new FontInfo[5];
                    Globals.s_clinicalReportFormat.ReportHeadingFont[1] = new FontInfo();
                    Globals.s_clinicalReportFormat.ReportHeadingFont[2] = new FontInfo();
                    Globals.s_clinicalReportFormat.ReportHeadingFont[3] = new FontInfo();
                    Globals.s_clinicalReportFormat.ReportHeadingFont[4] = new FontInfo();
                }

                if (!footerBegin)
                {
                    // Without an INCLUDE FOOTER line, the footer is included.
                    Globals.s_clinicalReportFormat.ReportFooterInclude = true;
                }

                // When the last data-field line had fewer than seven columns, isolate listing is
                // reset for every field.
                if (!isolateListingFound)
                {
                    for (int i = 1, end = Information.UBound(Globals.s_labDataFields, 1); i <= end; i++)
                    {
                        ref var s_labDataIDescr = ref Globals.s_labDataFields[i];

                        string fieldName = s_labDataIDescr.dbName;

                        // Only these seven standard fields are included in isolate listings; every
                        // other field is excluded.
                        if (fieldName == CommonFields.Origin.PatientID ||
                            fieldName == CommonFields.Location.Ward ||
                            fieldName == CommonFields.Specimen.SpecimenNumber ||
                            fieldName == CommonFields.Specimen.SpecimenDate ||
                            fieldName == CommonFields.Specimen.SpecimenType ||
                            fieldName == CommonFields.Microbiology.Organism ||
                            fieldName == CommonFields.Hidden.OrganismType)
                        {
                            s_labDataIDescr.IsolateListing = true;
                        }
                        else
                        {
                            s_labDataIDescr.IsolateListing = false;
                        }
                    }
                }

                // Runs after the field definitions and code lists are complete.
                CALNEVIO_Main.LoadSpecimenList();

                // -------------
                // ---- (18) delimiter options ------
                // -------------

                if (string.IsNullOrEmpty(Globals.Laboratory.CodeListFileOrigin))
                {
                    // Without a FILE ORIGIN setting, code lists are treated as ANSI and a code
                    // page is chosen below.
                    Globals.Laboratory.CodeListFileOrigin = TorroTec.EncodingHelper.FileTypes.ANSI;

                    bool chineseSet = false;

                    // The Chinese code pages, 950 for countries in the Big5 list and 936 for the
                    // simplified Chinese list, are considered only when the message culture is the
                    // default culture code.
                    if (Settings.Default.MessagesCultureCode == StaticTranslations.DefaultCultureCode)
                    {
                        if (EncodingHelper.Big5Countries.Contains(Globals.Laboratory.CountryCode.ToUpperInvariant()))
                        {
                            Globals.Laboratory.CodeListCodePage = 950;
                            chineseSet = true;
                        }
                        else if (EncodingHelper.SimplifiedChineseCountries.Contains(Globals.Laboratory.CountryCode.ToUpperInvariant()))
                        {
                            Globals.Laboratory.CodeListCodePage = 936;
                            chineseSet = true;
                        }
                    }

                    if (!chineseSet)
                    {
                        // Otherwise the Windows default ANSI code page for the laboratory's
                        // country is used.
                        Globals.Laboratory.CodeListCodePage = CALNEVIO_Main.WindowsSystemDefaultAnsiEncoding(Globals.Laboratory.CountryCode).CodePage;
                    }
                }

                // -------------
                // ---- (19) breakpoints notification ------
                // -------------

                if (!Globals.s_batchMode && !suppressBreakpointCheck)
                {
                    // Breakpoint dialogs appear only in interactive use, and only when the caller
                    // did not suppress them.
                    if (Globals.Laboratory.UseDynamicBreakpoints)
                    {
                        // The notice appears when the configured guideline year is older than the
                        // engine's breakpoint table year and either the stored notification year
                        // is also older or the stored notification date has been reached.
                        if (Globals.Laboratory.AMR_EngineConfig.GuidelineYear < AMR_Engine.Constants.BreakpointTableRevisionYear &&
                            (Globals.Laboratory.DynamicBreakpointsNotificationYear < AMR_Engine.Constants.BreakpointTableRevisionYear ||
                             Globals.Laboratory.DynamicBreakpointsNotificationDate <= DateTime.Now.Date))
                        {
                            // using var disposes the form when the enclosing block ends.
                            using var breakpointsNoticeForm = new DynamicBreakpointsNotification(modifyLab);

                            breakpointsNoticeForm.StartPosition = FormStartPosition.CenterScreen;
                            breakpointsNoticeForm.ShowDialog();
                        }
                    }
                    else
                    {
                        // Starts true, so the legacy notice below is considered unless the user
                        // answers Yes in the recommendation dialog.
                        bool ignoreSuccessiveDynamicNagPrompt = true;

                        if (Globals.Laboratory.DynamicBreakpointsRecommendationYear < AMR_Engine.Constants.BreakpointTableRevisionYear ||
                            Globals.Laboratory.DynamicBreakpointsRecommendationDate <= DateTime.Now.Date)
                        {
                            using var breakpointsRecommendForm = new DynamicBreakpointsRecommendation(modifyLab);

                            breakpointsRecommendForm.StartPosition = FormStartPosition.CenterScreen;
                            // Only a Yes answer suppresses the legacy notice for this read; any
                            // other result leaves it to the check below.
                            if (breakpointsRecommendForm.ShowDialog() == DialogResult.Yes)
                            {
                                ignoreSuccessiveDynamicNagPrompt = false;
                            }
                        }

                        if (ignoreSuccessiveDynamicNagPrompt)
                        {
                            // The legacy notice is skipped only when the stored year and revision
                            // are at least the engine's table year and minor change number and the
                            // stored date is still in the future. Otherwise it is shown.
                            if (!(Globals.Laboratory.LegacyBreakpointsNotificationYear >= AMR_Engine.Constants.BreakpointTableRevisionYear &&
                                   Globals.Laboratory.LegacyBreakpointsNotificationRevisionNumber >= AMR_Engine.Constants.BreakpointTableRevisionMinorChangeNumber &&
                                    Globals.Laboratory.LegacyBreakpointsNotificationDate > DateTime.Now.Date))
                            {
                                using var breakpointsNoticeForm = new LegacyBreakpointsNotification(modifyLab);

                                breakpointsNoticeForm.StartPosition = FormStartPosition.CenterScreen;
                                breakpointsNoticeForm.ShowDialog();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                bool ignore = false;
                // SystemErrorHandler receives the exception together with this routine's name and
                // ModuleName.
                modMiscellaneous.SystemErrorHandler(ex, "ReadConfigurationFile", ModuleName, false, ref ignore, false);
                // Any exception, including a FormatException from bool.Parse, int.Parse or
                // DateTime.ParseExact on a malformed value, ends the read with false.
                return false;
            }

            // Reached once every step has completed, including when the file was empty or had the
            // wrong header.
            return true;
        }

    }
}
