// Project: CALNEVIO, File: modAnalysisRoutines.MacroAnalyses.cs

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using static CALNEVIO.Globals;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class MacroAnalyses
        {
            /// <summary>
            /// Reads the analysis script at TheMacroFilePath + TheMacroFileName one line at a time
            /// and applies each keyword to Globals.Analysis and the s_analysis* option sets. When
            /// ReadMacroNameOnly is true, it returns at the first line that contains "=", after
            /// taking the name from it if that line is "Macro name". Otherwise, unless the caller
            /// is "DATA_ANALYSIS", it runs the configured analysis once the file ends. It returns
            /// false only when the script file does not exist.
            /// </summary>
            public static bool ReadRunMacro(ref string TheCallingRoutine, ref string TheMacroFilePath, 
                    ref string TheMacroFileName, ref bool ReadMacroNameOnly, ref string TheMacroName,
                    ref bool IfKeepAnalysisTempFile, ref bool IfInitializeCheckSameDataset,
                    ref FileNameInfo[] TheQuickAnalysisFiles, ref Criteria[] TheQuickAnalysisDateCriteria,
                    ref OutputModes TheQuickAnalysisOutputChoice, ref AnalysisExportFiles TheOutputFileInfo,
                    // GLASS
                    int GLASS_Year = -1,
                    bool GLASS_UseDateFilter = false,
                    int GLASS_VariableOverride = -1,
                    // Antibiogram
                    int antibiogramMinimumNumberOfIsolates = 20,
                    int antibiogramMinimumPercentageOfIsolates = 20,
                    bool antibiogramUseNonResistantStatistics = false,
                    DateTime GLASS_StartDateOverride = default(DateTime),
                    DateTime GLASS_EndDateOverride = default(DateTime))
            {
                // i, j and k hold 1-based positions from Strings.InStr, where 0 means "not found".
                // i1 is reused for every dash or colon position the keywords look up.
                int i = 0;
                int j = 0;
                int k = 0;
                int i1 = 0;

                // TheKeyword and TheOption are rewritten for each non-blank line that is not a
                // comment. TheOption is also handed to RunMacro, both at a "Begin analysis" line
                // and after the loop. The final run therefore receives the option of the last line
                // that was parsed, because comment and blank lines never overwrite it.
                string TheKeyword = string.Empty;
                string TheOption = string.Empty;
                // Holds the text inside the last "(...)" group of the current option. The study,
                // output, options, cluster and graph branches all read it only after the split
                // above has set or cleared it for the same line.
                string s_macroParenthesesText = string.Empty;
                // Set only by "BEGIN ANALYSIS" when the caller is "DATA_ANALYSIS". It is tested
                // after the switch, so the line that sets it is fully handled before the read loop
                // ends.
                bool IfStopReadingMacro = false;
                // Shared output buffer for every TorroTec.Misc.ParseDelimitedLine call in the
                // method. Each parse overwrites it, so its entries hold good only inside the
                // branch that filled it.
                string[] TempAry = System.Array.Empty<string>();
                // Receives the converted code for each value of a specimen-type criterion. The
                // display text and the tab-delimited values are then built from it.
                string TempStr6 = string.Empty;
                // The X and Y antibiotic codes cut out of the scatterplot parentheses. They are
                // resolved to antibiotic numbers straight after.
                string s_macroXAxisAntibiotic = string.Empty;
                string s_macroYAxisAntibiotic = string.Empty;
                // Row names one to three, the column list and the column time interval.
                // ParseRowsColumns fills them through ref parameters, and the study branch that
                // called it reads them at once.
                string s_macroRowVariableRiS1 = string.Empty;
                string s_macroRowVariableRiS2 = string.Empty;
                string s_macroRowVariableRiS3 = string.Empty;
                string s_macroColumnVariables = string.Empty;
                string s_macroColTI = string.Empty;
                // Time interval texts for row variables one to three. They are filled by
                // ParseRowsColumns and passed by ref to GetTimeIntervalTextShort. The folder
                // output branch also reuses TempStr2 to hold the folder path.
                string TempStr1 = string.Empty;
                string TempStr2 = string.Empty;
                string TempStr3 = string.Empty;
                // Upper-cased text after the colon of "Isolates:", "Antibiotics:", "Isolate
                // alerts:", "DHIS2:" and "Graph:" keywords. Only those keywords write it, so any
                // other keyword leaves the last value in place.
                string strKeywordDetail = string.Empty;
                // Each organism entry from an organisms line is copied here before it is passed by
                // ref to AddOrganismToAnalysisList.
                string strOrganism = string.Empty;
                string strOrganismResult = string.Empty;
                // These locals are assigned before each use inside their own keyword branch, so
                // they need no initial value.
                bool IfSelectAntibioticFirst;
                bool IfExclude;
                // The display text starts as the full option of an antibiotic line. It is replaced
                // by the localized "Tested" or "Not tested" text when one of those values appears.
                // The text values gather tab-delimited pairs of comparison type and number.
                string strAntibioticDisplayText = string.Empty;
                string strAntibioticTextValues = string.Empty;
                // Holds the integer code of an AntibioticComparisonType as text, so that it can be
                // written straight into the tab-delimited values.
                string strComparisonType = string.Empty;
                float sngComparisonValue;
                bool IfNoQualRationale;
                // strOptionsSection and strOptionsKeyword hold the two halves of "Options,
                // <section>: <key>". strOnePerPatientOption holds the sub-option after "One per
                // patient,". Each is set only by its own keyword form.
                string strOptionsSection = string.Empty;
                string strOptionsKeyword = string.Empty;
                string strOnePerPatientOption = string.Empty;
                // strParenthesesValue holds the unit text being tried in the one-per-patient unit
                // loop. strOptionText holds whatever follows the unit that matched.
                string strParenthesesValue = string.Empty;
                string strOptionText = string.Empty;
                // The bounds of the disk diffusion and MIC range lines. Both start at 0 and are
                // shared by the two range keywords for the whole read.
                float sngLow = 0f;
                float sngHigh = 0f;
                // Starts false, so the run after the loop takes place unless RunMacro sets this
                // flag through its ref parameter.
                bool IfEndMacro = false;
                // These six flags start false, so the first block of the script adds to the
                // organism, file, criteria, antibiotic and phenotype lists as they stand when
                // reading begins. Only after RunMacro sets a flag does the next line of that kind
                // replace its list, and the branch then clears the flag again.
                bool if_macroOrganism = false;
                bool IfFilesExcluded = false;
                bool IfFilterExcluded = false;
                bool IfDrugsExcluded = false;
                bool IfPhenotypeAntibiotics = false;
                bool IfAntibiotics = false;
                // Reused by "STUDY ANTIBIOTICS", "ANTIBIOTICS" and "ANTIBIOTICS FOR PHENOTYPES".
                // It is always set again before it is read.
                int tempAntibioticNumber;
                // Each trimmed name from a "Study antibiotics" list is placed here, because
                // GetAntibioticNumber takes its argument by ref.
                string macroAntibioticName = string.Empty;
                // These list boxes are never shown. They only give AddFileListFiles somewhere to
                // write when a data file turns out to be a file list.
                System.Windows.Forms.ListBox listBoxFileNames = new System.Windows.Forms.ListBox();
                System.Windows.Forms.ListBox listBoxFilePaths = new System.Windows.Forms.ListBox();
                // Folder and file name produced by ExtractFileNamePath. They are reused by the
                // data-file, latitude/longitude, meta-groups and geo-file branches, so each branch
                // reads them only right after its own call.
                string s_macroMultiFilePath = string.Empty;
                string s_macroMultiFileName = string.Empty;
                // Both arrays are reset to one slot before each file-list expansion.
                // AddFileListFiles then fills them by ref, with names and folders at matching
                // indexes.
                string[] TMP_File_Path = System.Array.Empty<string>();
                string[] strMultiFileName = System.Array.Empty<string>();
                // Becomes true only when the user answers No in the missing-file dialog. After
                // that, data-file lines break out at once, until a run sets IfFilesExcluded and
                // the next data-file line clears it.
                bool if_dataFileNotExist = false;
                // Set again on every line from the "(Cluster alerts)" marker, so it never carries
                // over from one line to the next.
                bool if_clusterSummary;
                // The cluster alerts key, such as "MAXTEMPORALSIZE", and the format taken from
                // "Cluster alerts, <format>: <key>". The default cluster branch needs both of them
                // from the same line.
                string strClusterAlertsOption = string.Empty;
                string strClusterAlertsFormat = string.Empty;
                // The GEOFILE branch uses the geo file only when FileExists leaves this flag
                // false.
                bool IfIgnore;
                // The output option with its last four characters cut off. It is compared with the
                // names in Globals.s_outputFormats.
                string s_macroFileName;
                // True when the output option ends in "file" or "path", in any casing.
                bool IfOutputFile;
                // Case-insensitive set of DHIS2 output keys already seen. Repeating "Output
                // filename 1" therefore does not raise NumExportFiles. For example, keys 1, 1 and
                // 2 give a count of 2.
                HashSet<string> export_file_string = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
                // The Back button can set this while the script is read. It is cleared here so
                // that an earlier cancel does not stop this run.
                Globals.CancelAnalysis = false;

                // Receives the ref flag of FileExists for the script check. Only the return value
                // decides whether the script is read.
                bool tempBool = false;
                // A missing script returns false before any analysis state is reset, so the
                // caller's current settings stay as they were.
                if (!modDatabaseTools.FileExists(TheMacroFilePath, TheMacroFileName, false, ref tempBool)) { return false; }

                // Resetting the analysis would wipe whatever the caller has loaded. It is skipped
                // when only the name is wanted, because that path returns after a single line.
                if ( ! ReadMacroNameOnly )
                {
                    // All five shared sets are passed by ref and reset together. Every keyword
                    // below writes into these same objects, so any setting the script does not
                    // name keeps whatever value InitializeAnalysis gives it.
                    modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref s_analysisOptions, ref s_analysisAlerts, ref s_analysisExportFiles, ref s_analysisClusterDetectionOptions);
                }

                // The path is built by plain concatenation, so TheMacroFilePath is expected to end
                // with a directory separator. The using block closes the reader on every exit,
                // including the early return of a name-only read and any exception thrown from a
                // keyword branch.
                using (StreamReader macroReader = new StreamReader(TheMacroFilePath + TheMacroFileName))
                {
                    // Besides the end of the stream, the loop also stops after a line that leaves
                    // CancelAnalysis or IfStopReadingMacro set. Both are tested after the switch.
                    while (!macroReader.EndOfStream)
                    {
                        // EndOfStream is tested first, so ReadLine always returns a line here,
                        // though it may be empty.
                        string macroLine = macroReader.ReadLine();
                        // Comment lines are dropped before any parsing. A comment that happens to
                        // contain "=" therefore never ends a name-only read.
                        if (macroLine.Trim().StartsWith(MacroComment)) continue;

                        // Blank and whitespace-only lines skip all parsing, but they still reach
                        // the cancel and stop checks at the bottom of the loop.
                        if ( !string.IsNullOrWhiteSpace(macroLine))
                        {
                            // Antibiotic lines may use "<", ">" or "=" as the split point, because
                            // the option itself starts with a comparison such as ">=16".
                            bool IfSusceptibilities = (Strings.InStr(macroLine.Trim().NullSafeUpperInvariant(), "ANTIBIOTICS") == 1);

                            // 1-based position of the first "=", or 0 if there is none.
                            i = Strings.InStr(macroLine, "=");
                            if (IfSusceptibilities)
                            {
                                // Positions of the first "<" and the first ">" in the raw line, or
                                // 0 when absent.
                                j = Strings.InStr(macroLine, "<");
                                k = Strings.InStr(macroLine, ">");

                                // When both "<" and ">" appear, the later one is cleared, so the
                                // earlier one is taken as the split point.
                                if ((j > 0) && (k > 0))
                                {
                                    // For example, in "Antibiotics: AMP >4, <16" the ">" comes
                                    // first, so j is cleared. The split happens at ">" and the
                                    // option becomes ">4, <16". Its two comparisons are separated
                                    // later by the comma parser.
                                    if (j > k)
                                    {
                                        j = 0;
                                    }
                                    else
                                    {
                                        k = 0;
                                    }
                                }

                                // Of "<" and "=", the one further right is cleared, so the
                                // operator closest to the keyword wins.
                                if ((j > 0) && (i > 0))
                                {
                                    // For example, in "Antibiotics: AMP <=4" the "<" sits just
                                    // before the "=", so i is cleared. The option becomes "<=4"
                                    // rather than "=4", and the two-character operator test later
                                    // recognises it.
                                    if (j > i)
                                    {
                                        j = 0;
                                    }
                                    else
                                    {
                                        i = 0;
                                    }
                                }

                                if ((k > 0) && (i > 0))
                                {
                                    // A line such as "Antibiotics: AMP =R" has no "<" or ">", so
                                    // only i is left and the split happens at the "=".
                                    if (k > i)
                                    {
                                        k = 0;
                                    }
                                    else
                                    {
                                        i = 0;
                                    }
                                }

                                // For antibiotic lines the option keeps its operator:
                                // "Antibiotics: AMP >=16" gives the keyword "Antibiotics: AMP" and
                                // the option ">=16". The comparison parser later reads that
                                // leading operator.
                                if (j > 0)
                                {
                                    // Strings.Left with length j-1 takes everything before the
                                    // operator. Strings.Mid from j keeps the operator itself.
                                    TheKeyword = Strings.Left(macroLine, j - 1).Trim();
                                    TheOption = Strings.Mid(macroLine, j).Trim();
                                }
                                else if (k > 0)
                                {
                                    // Same split as for "<": the keyword is the text before ">",
                                    // and the option keeps the ">" and everything after it.
                                    TheKeyword = Strings.Left(macroLine, k - 1).Trim();
                                    TheOption = Strings.Mid(macroLine, k).Trim();
                                }
                                else if (i > 0)
                                {
                                    // With only "=", the option keeps its leading "=". For
                                    // example, "=S" later loses its first character and is matched
                                    // as "S".
                                    TheKeyword = Strings.Left(macroLine, i - 1).Trim();
                                    TheOption = Strings.Mid(macroLine, i).Trim();
                                }
                                else
                                {
                                    // An antibiotic line with no operator gets an empty keyword,
                                    // so it matches no case in the switch and does nothing.
                                    TheKeyword = string.Empty;
                                    TheOption = string.Empty;
                                }
                            }
                            else if (i > 0)
                            {
                                // Only the first "=" splits the line, so the option may itself
                                // contain "=". For example, "Study = Scatterplot (X = AMP, Y =
                                // GEN)" gives the keyword "Study" and the option "Scatterplot (X =
                                // AMP, Y = GEN)".
                                TheKeyword = Strings.Left(macroLine, i - 1).Trim();
                                // Unlike antibiotic lines, other lines start the option at i+1, so
                                // the "=" is dropped.
                                TheOption = Strings.Mid(macroLine, i + 1).Trim();

                                // A name-only read stops at the first "key = value" line. The name
                                // is picked up only if that line is "Macro name", so the name line
                                // has to come before any other keyword line.
                                if (ReadMacroNameOnly)
                                {
                                    // For the list of analyses, read the macro name and stop
                                    if (TheKeyword.NullSafeUpperInvariant() == "MACRO NAME" && ! string.IsNullOrEmpty( TheOption ))
                                    {
                                        // TheMacroName is a ref parameter, so the caller receives
                                        // the name. A name-only read keeps the raw option, without
                                        // the DynamicTranslator.Report step that a full read
                                        // applies.
                                        TheMacroName = TheOption;
                                        // The null-conditional call does nothing when no handler
                                        // is attached to ReportSummaryProgressMessage.
                                        ReportSummaryProgressMessage?.Invoke(TheMacroName);
                                    }
                                    // Cleared so that reading just a name does not leave a macro
                                    // name in the shared analysis state.
                                    Globals.Analysis.MacroName = string.Empty;
                                    // Returning inside the using block still closes the reader.
                                    // The result is true even when the first "=" line is not
                                    // "Macro name" or has an empty value, and in that case
                                    // TheMacroName is left as the caller passed it.
                                    return true;
                                }
                            }
                            else
                            {
                                // A line with no "=" becomes a keyword with an empty option. This
                                // is how bare commands such as "Begin analysis" are written.
                                TheKeyword = macroLine;
                                // The keyword keeps its raw spacing here. macroKeyword below is
                                // trimmed and upper-cased, so "  begin analysis  " still matches
                                // "BEGIN ANALYSIS".
                                TheOption = string.Empty;
                            }

                            // These tests are case-insensitive, but the removals below match only
                            // the exact casing "(Tables)" and "(Graphs)". Other casings set the
                            // flag but leave the text in the option.
                            bool ifShowTables = (Strings.InStr(TheOption.NullSafeUpperInvariant(), "(TABLES)") > 0);
                            bool IfShowGraphs = (Strings.InStr(TheOption.NullSafeUpperInvariant(), "(GRAPHS)") > 0);
                            // For example, "Study = %RIS AND TEST MEASUREMENTS (Tables)" sets the
                            // tables flag, and the option becomes "%RIS AND TEST MEASUREMENTS".
                            // The parentheses step below then finds no group left.
                            TheOption = TheOption.Replace("(Tables)", string.Empty).Trim();
                            TheOption = TheOption.Replace("(Graphs)", string.Empty).Trim();

                            // This has the same case rule: the flag is case-insensitive, but only
                            // "(Cluster alerts)" in that exact casing is removed.
                            if_clusterSummary = (Strings.InStr(TheOption.NullSafeUpperInvariant(), "(CLUSTER ALERTS)") > 0);
                            TheOption = TheOption.Replace("(Cluster alerts)", string.Empty).Trim();

                            // Data-file options keep their parentheses, because file paths may
                            // contain them.
                            if (!TheKeyword.NullSafeUpperInvariant().StartsWith("DATA FILE"))
                            {
                                // Only the last "(...)" group is taken. For example, "Study = %RIS
                                // (Organism by Ward)" leaves "Organism by Ward" in
                                // s_macroParenthesesText.
                                int openParenthesisIndex = TheOption.LastIndexOf("(");
                                int closeParenthesisIndex = TheOption.LastIndexOf(")");

                                // An open parenthesis at index 0 is not treated as a suffix, so an
                                // option that begins with "(" keeps its whole text.
                                if (openParenthesisIndex > 0 && closeParenthesisIndex > openParenthesisIndex)
                                {
                                    // Substring takes the text strictly between the two
                                    // parentheses. Any text after the closing parenthesis is
                                    // dropped together with the group.
                                    s_macroParenthesesText = TheOption.Substring(openParenthesisIndex + 1, closeParenthesisIndex - openParenthesisIndex - 1);
                                    // Strings.Left takes openParenthesisIndex - 1 characters. For
                                    // "%RIS (Organism by Ward)" the "(" is at index 5, so four
                                    // characters, "%RIS", are kept.
                                    TheOption = Strings.Left(TheOption, openParenthesisIndex - 1).Trim();
                                }
                                else
                                {
                                    // Cleared on every line that has no suffix, so text in
                                    // parentheses never leaks from one keyword into the next.
                                    s_macroParenthesesText = string.Empty;
                                }
                            }

                            // A prefix such as "Options, <section>: <key>" is reduced to the
                            // keyword "OPTIONS". The rest is kept upper-cased in
                            // strOptionsKeyword, and the "OPTIONS" case splits it on ":" later.
                            if (Strings.Left(TheKeyword.Trim(), Strings.Len("OPTIONS,")).NullSafeUpperInvariant() == "OPTIONS,")
                            {
                                // Strings.Len("OPTIONS,") is 8, so Mid starts at character 9. For
                                // example, "Options, Overall: Use expert rules" gives "OVERALL:
                                // USE EXPERT RULES", which the "OPTIONS" case later splits at the
                                // colon.
                                strOptionsKeyword = Strings.Mid(TheKeyword, Strings.Len("OPTIONS,") + 1).Trim().NullSafeUpperInvariant();
                                // Once the keyword is rewritten to "OPTIONS", none of the colon
                                // checks below match it, so strKeywordDetail keeps its earlier
                                // value.
                                TheKeyword = "OPTIONS";
                            }
                            else if (Strings.Left(TheKeyword.Trim(), Strings.Len("ONE PER PATIENT,")).NullSafeUpperInvariant() == "ONE PER PATIENT,")
                            {
                                // The sub-option after the comma, such as "UNIT", picks the branch
                                // in the "ONE PER PATIENT" case.
                                strOnePerPatientOption = Strings.Mid(TheKeyword, Strings.Len("ONE PER PATIENT,") + 1).Trim().NullSafeUpperInvariant();
                                // For example, "One per patient, Unit = By patient, First isolate"
                                // gives the sub-option "UNIT" and the option "By patient, First
                                // isolate".
                                TheKeyword = "ONE PER PATIENT";
                            }
                            else if (Strings.Left(TheKeyword.Trim(), Strings.Len("CLUSTER ALERTS,")).NullSafeUpperInvariant() == "CLUSTER ALERTS,")
                            {
                                // From "Cluster alerts, <format>: <key>", this takes the format
                                // between the comma and the colon. The keyword is then rewritten
                                // as "CLUSTER ALERTS:<key>" so the check below extracts the key.
                                // Without a colon the length becomes negative and Strings.Mid
                                // throws.
                                strClusterAlertsFormat = Strings.Mid(TheKeyword, Strings.Len("CLUSTER ALERTS,") + 1, Strings.InStr(TheKeyword, ":") - Strings.Len("CLUSTER ALERTS,") - 1).Trim().NullSafeUpperInvariant();
                                // Worked through "Cluster alerts, SaTScan: MaxTemporalSize": the
                                // prefix is 15 characters long and the colon is at 24. Mid then
                                // takes 24 - 15 - 1 = 8 characters from position 16, which gives "
                                // SaTScan" and becomes "SATSCAN" after the trim and upper-casing.
                                // The keyword becomes "CLUSTER ALERTS: MaxTemporalSize".
                                TheKeyword = "CLUSTER ALERTS:" + Strings.Mid(TheKeyword, Strings.InStr(TheKeyword, ":") + 1);
                            }

                            // These checks must run after the comma forms above. The "CLUSTER
                            // ALERTS:" test depends on the keyword rebuilt there.
                            if (Strings.Left(TheKeyword.Trim(), Strings.Len("ISOLATES:")).NullSafeUpperInvariant() == "ISOLATES:")
                            {
                                // The text after the colon is kept upper-cased, for example the
                                // database field name in "Isolates: WARD".
                                strKeywordDetail = Strings.Mid(TheKeyword, Strings.Len("ISOLATES:") + 1).Trim().NullSafeUpperInvariant();
                                // For example, "Isolates: WARD = ICU, ER" gives the detail "WARD"
                                // and the option "ICU, ER".
                                TheKeyword = "ISOLATES";
                            }
                            else if (Strings.Left(TheKeyword.Trim(), Strings.Len("ANTIBIOTICS:")).NullSafeUpperInvariant() == "ANTIBIOTICS:")
                            {
                                strKeywordDetail = Strings.Mid(TheKeyword, Strings.Len("ANTIBIOTICS:") + 1).Trim().NullSafeUpperInvariant();
                                // For example, "Antibiotics: AMP" gives "AMP". The antibiotic
                                // branch later passes it to GetAntibioticNumber.
                                TheKeyword = "ANTIBIOTICS";
                            }
                            else if (Strings.Left(TheKeyword.Trim(), Strings.Len("CLUSTER ALERTS:")).NullSafeUpperInvariant() == "CLUSTER ALERTS:")
                            {
                                // strClusterAlertsOption is kept apart from strKeywordDetail
                                // because the cluster branch also needs strClusterAlertsFormat
                                // from the same line.
                                strClusterAlertsOption = Strings.Mid(TheKeyword, Strings.InStr(TheKeyword, ":") + 1).Trim().NullSafeUpperInvariant();
                                TheKeyword = "CLUSTER ALERTS";
                            }
                            else if (Strings.Left(TheKeyword.Trim(), Strings.Len("ISOLATE ALERTS:")).NullSafeUpperInvariant() == "ISOLATE ALERTS:")
                            {
                                // The text after the first colon is taken. For example, "Isolate
                                // alerts: High priority = True" gives "HIGH PRIORITY".
                                strKeywordDetail = Strings.Mid(TheKeyword, Strings.InStr(TheKeyword, ":") + 1).Trim().NullSafeUpperInvariant();
                                TheKeyword = "ISOLATE ALERTS";
                            }
                            else if (Strings.Left(TheKeyword.Trim(), Strings.Len("DHIS2:")).NullSafeUpperInvariant() == "DHIS2:")
                            {
                                // For example, "DHIS2: Output filename 1" gives "OUTPUT FILENAME
                                // 1", which the DHIS2 branch matches.
                                strKeywordDetail = Strings.Mid(TheKeyword, Strings.InStr(TheKeyword, ":") + 1).Trim().NullSafeUpperInvariant();
                                TheKeyword = "DHIS2";
                            }
                            else if (Strings.Left(TheKeyword.Trim(), Strings.Len("Graph:")).NullSafeUpperInvariant() == "GRAPH:")
                            {
                                // "Graph:" and "GRAPH:" have the same length, so the upper-cased
                                // prefix test works with either spelling. The detail becomes
                                // "ROW", "COLUMN" or "RESET".
                                strKeywordDetail = Strings.Mid(TheKeyword, Strings.InStr(TheKeyword, ":") + 1).Trim().NullSafeUpperInvariant();
                                TheKeyword = "GRAPH";
                            }

                            // Removed before the switch so the study name matches exactly. The
                            // scatterplot branch reads the flag again from the raw line.
                            TheOption = TheOption.Replace("with test interpretations", "").Trim();

                            // Any keyword equal to the organism field name is routed to the same
                            // handling as "ORGANISMS".
                            string macroKeyword = TheKeyword.Trim().NullSafeUpperInvariant() ?? string.Empty;
                            // The organism field name is compared exactly with the upper-cased
                            // keyword.
                            if (macroKeyword == (CommonFields.Microbiology.Organism ?? string.Empty))
                            {
                                macroKeyword = "ORGANISMS";
                            }

                            // A keyword that matches no case falls to the default branch, which
                            // acts only on the laboratory field name. Any other unknown line is
                            // ignored.
                            switch (macroKeyword)
                            {
                                // The name is passed through DynamicTranslator.Report before it is
                                // stored and shown.
                                case "MACRO NAME":
                                    // TheMacroName is a ref parameter, so the caller also receives
                                    // the translated name.
                                    TheMacroName = DynamicTranslator.Report(TheOption);
                                    Globals.Analysis.MacroName = TheMacroName;
                                    if (!string.IsNullOrEmpty(Globals.Analysis.ReportName) && !string.IsNullOrEmpty(Globals.Analysis.MacroName))
                                    {
                                        // When a report name is already set, progress shows
                                        // "report - macro". Otherwise it shows only the macro
                                        // name.
                                        ReportSummaryProgressMessage?.Invoke(string.Join(TextConstants.HyphenSpacer, Globals.Analysis.ReportName, Globals.Analysis.MacroName));
                                    }
                                    else if (!string.IsNullOrEmpty(Globals.Analysis.MacroName))
                                    {
                                        ReportSummaryProgressMessage?.Invoke(Globals.Analysis.MacroName);
                                    }
                                    break;

                                // For "DATA_ANALYSIS" the script is read only up to this point, so
                                // that the settings are loaded into the screen without running
                                // anything. Other callers run the analysis here and keep reading,
                                // so one script can hold several analyses.
                                case "BEGIN ANALYSIS":
                                    // The caller names are compared exactly and are
                                    // case-sensitive, here and in the data-file, output and
                                    // laboratory branches.
                                    if (TheCallingRoutine == "DATA_ANALYSIS")
                                    {
                                        // This break leaves only the switch. The loop ends at the
                                        // IfStopReadingMacro check that follows, and the run after
                                        // the loop is also skipped for this caller.
                                        IfStopReadingMacro = true;
                                        break;
                                    }

                                    // The Excluded/IfAntibiotics/organism flags are passed by ref.
                                    // This lets RunMacro mark which lists the next block of the
                                    // script should start afresh.
                                    RunMacro(TheCallingRoutine, ref IfInitializeCheckSameDataset, ref IfKeepAnalysisTempFile, TheMacroFileName, TheMacroFilePath, TheOutputFileInfo, TheQuickAnalysisDateCriteria, TheQuickAnalysisFiles, TheQuickAnalysisOutputChoice, ref IfEndMacro, TheOption, ref IfFilterExcluded, ref IfDrugsExcluded, ref IfFilesExcluded, ref IfAntibiotics, ref if_macroOrganism, ref IfPhenotypeAntibiotics);
                                    break;

                                case "STUDY":
                                    // Older scripts used "%RIS AND HISTOGRAMS". It is mapped to
                                    // the current name before matching.
                                    TheOption = TheOption.NullSafeUpperInvariant().Replace("%RIS AND HISTOGRAMS", "RIS AND TEST MEASUREMENTS");

                                    // With neither "(Tables)" nor "(Graphs)" present, both are
                                    // shown.
                                    if (!ifShowTables && !IfShowGraphs)
                                    {
                                        ifShowTables = true;
                                        IfShowGraphs = true;
                                    }

                                    switch (TheOption.NullSafeUpperInvariant())
                                    {
                                        case "%RIS":
                                        case "HISTOGRAMS":
                                        case "RIS AND TEST MEASUREMENTS":
                                        case "SUSCEPTIBILITY SUMMARY":
                                        case "MULTI-FILE %RIS AND DISTRIBUTIONS":
                                        case "MULTI-FILE SUSCEPTIBILITY SUMMARY":
                                        case "MULTI-FILE %RIS AND SUSCEPTIBILITY SUMMARY":
                                            // Cleared first so that studies which never call
                                            // ParseRowsColumns, namely "%RIS", "HISTOGRAMS" and
                                            // the multi-file distributions, skip the column-list
                                            // step below.
                                            s_macroColumnVariables = string.Empty;

                                            // "%RIS" and "HISTOGRAMS" have fixed table and graph
                                            // settings and ignore the markers. Only "RIS AND TEST
                                            // MEASUREMENTS" follows them.
                                            switch (TheOption.NullSafeUpperInvariant())
                                            {
                                                case "%RIS":
                                                    // "%RIS" shows tables only and "HISTOGRAMS" shows
                                                    // both, whatever markers the line carries.
                                                    Globals.Analysis.Study = AnalysisStudyTypes.RIS;
                                                    Globals.Analysis.RisShowTables = true;
                                                    Globals.Analysis.RisShowGraphs = false;
                                                    break;

                                                case "HISTOGRAMS":
                                                    Globals.Analysis.Study = AnalysisStudyTypes.RIS;
                                                    Globals.Analysis.RisShowTables = true;
                                                    Globals.Analysis.RisShowGraphs = true;
                                                    break;

                                                case "RIS AND TEST MEASUREMENTS":
                                                    Globals.Analysis.Study = AnalysisStudyTypes.RIS;
                                                    Globals.Analysis.RisShowTables = ifShowTables;
                                                    Globals.Analysis.RisShowGraphs = IfShowGraphs;
                                                    // Up to three row variables, each with its own time
                                                    // interval, are parsed from the parenthesised text.
                                                    ParseRowsColumns(ref s_macroColumnVariables, ref s_macroColTI, s_macroParenthesesText, ref s_macroRowVariableRiS1, ref s_macroRowVariableRiS2, ref s_macroRowVariableRiS3, ref TempStr1, ref TempStr2, ref TempStr3);
                                                    // An empty fallback name is passed, so a missing row
                                                    // name gets no default field here. The profile and
                                                    // listing column lookups, by contrast, fall back to
                                                    // the specimen date.
                                                    Globals.Analysis.RisRowVariable1 = GetDataFieldNumber(s_macroRowVariableRiS1, "", Globals.s_labDataFields);
                                                    Globals.Analysis.RisRowTimeInterval1 = GetTimeIntervalTextShort(ref TempStr1);
                                                    Globals.Analysis.RisRowVariable2 = GetDataFieldNumber(s_macroRowVariableRiS2, "", Globals.s_labDataFields);
                                                    Globals.Analysis.RisRowTimeInterval2 = GetTimeIntervalTextShort(ref TempStr2);
                                                    Globals.Analysis.RisRowVariable3 = GetDataFieldNumber(s_macroRowVariableRiS3, "", Globals.s_labDataFields);
                                                    Globals.Analysis.RisRowTimeInterval3 = GetTimeIntervalTextShort(ref TempStr3);
                                                    break;

                                                case "SUSCEPTIBILITY SUMMARY":
                                                    // The study type is set before the parentheses text
                                                    // is edited. The edit changes only
                                                    // s_macroParenthesesText, which the next line
                                                    // resets.
                                                    Globals.Analysis.Study = AnalysisStudyTypes.SusceptibilitySummary;

                                                    // A placeholder lets one template choose at run time
                                                    // between %NON-RESISTANT and %SUSCEPTIBLE columns,
                                                    // driven by antibiogramUseNonResistantStatistics.
                                                    if (s_macroParenthesesText.Contains("{StatisticsVariables}"))
                                                    {
                                                        string strStatistics = antibiogramUseNonResistantStatistics ? "%NON-RESISTANT" : "%SUSCEPTIBLE";
                                                        // For example, "(Organism by {StatisticsVariables})"
                                                        // becomes "(Organism by %NON-RESISTANT)" when
                                                        // antibiogramUseNonResistantStatistics is true.
                                                        s_macroParenthesesText = s_macroParenthesesText.Replace("{StatisticsVariables}", strStatistics);
                                                    }

                                                    ParseRowsColumns(ref s_macroColumnVariables, ref s_macroColTI, s_macroParenthesesText, ref s_macroRowVariableRiS1, ref s_macroRowVariableRiS2, ref s_macroRowVariableRiS3, ref TempStr1, ref TempStr2, ref TempStr3);
                                                    // The summary always has organism as row 1. If the
                                                    // script lists organism first, its rows are used as
                                                    // given. Otherwise organism is put in front and the
                                                    // script's first two rows move down to rows 2 and 3,
                                                    // so a third script row is dropped.
                                                    if ((s_macroRowVariableRiS1 ?? string.Empty) == (CommonFields.Microbiology.Organism ?? string.Empty))
                                                    {
                                                        Globals.Analysis.RisSummaryRowVariable1 = GetDataFieldNumber(s_macroRowVariableRiS1, "", Globals.s_labDataFields);
                                                        Globals.Analysis.RisSummaryRowTimeInterval1 = GetTimeIntervalTextShort(ref TempStr1);
                                                        Globals.Analysis.RisSummaryRowVariable2 = GetDataFieldNumber(s_macroRowVariableRiS2, "", Globals.s_labDataFields);
                                                        Globals.Analysis.RisSummaryRowTimeInterval2 = GetTimeIntervalTextShort(ref TempStr2);
                                                        Globals.Analysis.RisSummaryRowVariable3 = GetDataFieldNumber(s_macroRowVariableRiS3, "", Globals.s_labDataFields);
                                                        Globals.Analysis.RisSummaryRowTimeInterval3 = GetTimeIntervalTextShort(ref TempStr3);
                                                    }
                                                    else
                                                    {
                                                        Globals.Analysis.RisSummaryRowVariable1 = GetDataFieldNumber(CommonFields.Microbiology.Organism, "", Globals.s_labDataFields);
                                                        // The organism row that is put in front always gets
                                                        // an empty time interval.
                                                        Globals.Analysis.RisSummaryRowTimeInterval1 = string.Empty;
                                                        Globals.Analysis.RisSummaryRowVariable2 = GetDataFieldNumber(s_macroRowVariableRiS1, "", Globals.s_labDataFields);
                                                        Globals.Analysis.RisSummaryRowTimeInterval2 = GetTimeIntervalTextShort(ref TempStr1);
                                                        Globals.Analysis.RisSummaryRowVariable3 = GetDataFieldNumber(s_macroRowVariableRiS2, "", Globals.s_labDataFields);
                                                        Globals.Analysis.RisSummaryRowTimeInterval3 = GetTimeIntervalTextShort(ref TempStr2);
                                                    }
                                                    // The table and graph flags of the summary follow
                                                    // the "(Tables)" and "(Graphs)" markers, or both are
                                                    // on when neither marker is given.
                                                    Globals.Analysis.RisSummaryShowTables = ifShowTables;
                                                    Globals.Analysis.RisSummaryShowGraphs = IfShowGraphs;
                                                    break;

                                                case "MULTI-FILE %RIS AND DISTRIBUTIONS":
                                                    Globals.Analysis.Study = AnalysisStudyTypes.MultiFileRisAndDistributions;
                                                    // Multi-file distributions never call
                                                    // ParseRowsColumns, and their column list was
                                                    // cleared above, so the column-list step is skipped.
                                                    Globals.Analysis.MultiSuscAndRis = false;
                                                    break;

                                                case "MULTI-FILE SUSCEPTIBILITY SUMMARY":
                                                    Globals.Analysis.Study = AnalysisStudyTypes.MultiFileSusceptibilitySummary;
                                                    Globals.Analysis.MultiSuscAndRis = false;
                                                    // The multi-file summary parses rows and columns,
                                                    // but only its column list is used from here, in the
                                                    // column-list step below.
                                                    ParseRowsColumns(ref s_macroColumnVariables, ref s_macroColTI, s_macroParenthesesText, ref s_macroRowVariableRiS1, ref s_macroRowVariableRiS2, ref s_macroRowVariableRiS3, ref TempStr1, ref TempStr2, ref TempStr3);
                                                    break;

                                                case "MULTI-FILE %RIS AND SUSCEPTIBILITY SUMMARY":
                                                    Globals.Analysis.Study = AnalysisStudyTypes.MultiFileSusceptibilitySummary;
                                                    // The only difference from the plain multi-file
                                                    // summary is that MultiSuscAndRis is set to true.
                                                    Globals.Analysis.MultiSuscAndRis = true;
                                                    ParseRowsColumns(ref s_macroColumnVariables, ref s_macroColTI, s_macroParenthesesText, ref s_macroRowVariableRiS1, ref s_macroRowVariableRiS2, ref s_macroRowVariableRiS3, ref TempStr1, ref TempStr2, ref TempStr3);
                                                    break;
                                            }

                                            // Studies with no column list leave
                                            // RisSummaryColumnVariables as it was.
                                            if (string.IsNullOrEmpty(s_macroColumnVariables)) break;

                                            string[] tempRisSummaryColumnVariables = System.Array.Empty<string>();
                                            int columnVariableCount = 0;
                                            // Columns are joined with "+". For example,
                                            // "%SUSCEPTIBLE+%RESISTANT" gives two columns in that
                                            // order. Unknown names are skipped, and no entries
                                            // means an empty list.
                                            TorroTec.Misc.ParseDelimitedLine(s_macroColumnVariables, "+", false, ref columnVariableCount, ref tempRisSummaryColumnVariables, int.MaxValue, false);
                                            // When a column list is given, it replaces the earlier
                                            // list rather than adding to it.
                                            Globals.Analysis.RisSummaryColumnVariables.Clear();
                                            // The loop starts at index 0. Any entry, an empty one
                                            // included, that matches no case below is skipped.
                                            for (int columnIndex = 0; columnIndex < tempRisSummaryColumnVariables.Length; columnIndex++)
                                            {
                                                // The upper-cased name must match exactly, so a
                                                // spelling such as "% Susceptible" with a space
                                                // matches nothing.
                                                switch (tempRisSummaryColumnVariables[columnIndex].NullSafeUpperInvariant())
                                                {
                                                    case "%SUSCEPTIBLE":
                                                        Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.PercentSusceptible);
                                                        break;
                                                    case "%RESISTANT":
                                                        Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.PercentResistant);
                                                        break;
                                                    case "%NON-RESISTANT":
                                                        Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.PercentNonResistant);
                                                        break;
                                                    case "%NON-SUSCEPTIBLE":
                                                        Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.PercentNonSusceptible);
                                                        break;
                                                    case "%INTERMEDIATE":
                                                        Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.PercentIntermediate);
                                                        break;
                                                    case "%SUSCEPTIBLE-DOSE-DEPENDENT":
                                                        Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.PercentSuscDoseDependent);
                                                        break;
                                                    case "%WILD-TYPE":
                                                        Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.PercentWildType);
                                                        break;
                                                    case "%NON-WILD-TYPE":
                                                        Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.PercentNonWildType);
                                                        break;
                                                }
                                            }
                                            break;

                                        case "SCATTERPLOT":
                                            // The X antibiotic is read from text such as "X = AMP,
                                            // Y = GEN". The text after the first "X" is taken,
                                            // then the text after its "=", cut at the first comma.
                                            // If that slice has no comma, Strings.Left gets a
                                            // negative length and throws.
                                            s_macroXAxisAntibiotic = Strings.Mid(s_macroParenthesesText, Strings.InStr(s_macroParenthesesText, "X") + Strings.Len("X") + 1).Trim();
                                            s_macroXAxisAntibiotic = Strings.Mid(s_macroXAxisAntibiotic, Strings.InStr(s_macroXAxisAntibiotic, "=") + Strings.Len("=") + 1).Trim();
                                            s_macroXAxisAntibiotic = Strings.Left(s_macroXAxisAntibiotic, Strings.InStr(s_macroXAxisAntibiotic, ",") - 1).Trim();

                                            // Y is the last item, so everything after its "=" is
                                            // kept and no comma cut is applied.
                                            s_macroYAxisAntibiotic = Strings.Mid(s_macroParenthesesText, Strings.InStr(s_macroParenthesesText, "Y") + Strings.Len("Y") + 1).Trim();
                                            s_macroYAxisAntibiotic = Strings.Mid(s_macroYAxisAntibiotic, Strings.InStr(s_macroYAxisAntibiotic, "=") + Strings.Len("=") + 1).Trim();

                                            Globals.Analysis.XAxisAntibioticNum = GetAntibioticNumber(ref s_macroXAxisAntibiotic);
                                            // An unknown antibiotic falls back to the first
                                            // antibiotic whenever the laboratory has at least one,
                                            // so the scatterplot always has an axis to draw.
                                            if (Globals.Analysis.XAxisAntibioticNum == 0 && Information.UBound(Globals.s_labDrugs, 1) > 0)
                                            {
                                                Globals.Analysis.XAxisAntibioticNum = 1;
                                            }
                                            Globals.Analysis.YAxisAntibioticNum = GetAntibioticNumber(ref s_macroYAxisAntibiotic);
                                            if (Globals.Analysis.YAxisAntibioticNum == 0 && Information.UBound(Globals.s_labDrugs, 1) > 0)
                                            {
                                                Globals.Analysis.YAxisAntibioticNum = 1;
                                            }

                                            // When both axes use the same test method, one
                                            // scatterplot type is chosen; otherwise the other.
                                            if (Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod == Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod)
                                            {
                                                Globals.Analysis.Study = AnalysisStudyTypes.ScatterplotSameTestMethod;
                                            }
                                            else
                                            {
                                                Globals.Analysis.Study = AnalysisStudyTypes.ScatterplotDifferentTestMethod;
                                            }

                                            // This looks at the raw line, because the phrase has
                                            // already been removed from TheOption.
                                            Globals.Analysis.ScatterPlotQualitative = Strings.InStr(macroLine, "with test interpretations") != 0;
                                            break;

                                        case "RESISTANCE PROFILES LISTING":
                                        case "RESISTANCE PROFILES SUMMARY":
                                        case "RESISTANCE PROFILES LISTING AND SUMMARY":
                                            // The three forms share one study type. The switch
                                            // below picks the listing, summary or combined option.
                                            Globals.Analysis.Study = AnalysisStudyTypes.ResistanceProfiles;

                                            switch (TheOption.NullSafeUpperInvariant())
                                            {
                                                case "RESISTANCE PROFILES LISTING":
                                                    Globals.Analysis.ProfileListingAndSummaryOption = ResistanceProfileAnalysisOptions.Listing;
                                                    break;

                                                case "RESISTANCE PROFILES SUMMARY":
                                                    Globals.Analysis.ProfileListingAndSummaryOption = ResistanceProfileAnalysisOptions.Summary;
                                                    break;

                                                case "RESISTANCE PROFILES LISTING AND SUMMARY":
                                                    Globals.Analysis.ProfileListingAndSummaryOption = ResistanceProfileAnalysisOptions.ListingAndSummary;
                                                    break;
                                            }

                                            ParseRowsColumns(ref s_macroColumnVariables, ref s_macroColTI, s_macroParenthesesText, ref s_macroRowVariableRiS1, ref s_macroRowVariableRiS2, ref s_macroRowVariableRiS3, ref TempStr1, ref TempStr2, ref TempStr3);
                                            // Profile-based row names map to the fixed codes 0 to
                                            // 3 and are followed by two data fields. Any other
                                            // first row is a data field: profile code 0 is placed
                                            // in front and the script's rows shift down.
                                            switch (s_macroRowVariableRiS1.NullSafeUpperInvariant())
                                            {
                                                case "RESISTANCE PROFILE":
                                                case "NUMBER OF ANTIBIOTICS":
                                                case "RESISTANCE CLASSES":
                                                case "NUMBER OF CLASSES":
                                                    switch (s_macroRowVariableRiS1.NullSafeUpperInvariant())
                                                    {
                                                        // The codes follow a fixed order that differs from
                                                        // the case labels: profile 0, classes 1, number of
                                                        // antibiotics 2, number of classes 3.
                                                        case "RESISTANCE PROFILE":
                                                            Globals.Analysis.ProfileSummaryRowVariable1 = 0;
                                                            break;
                                                        case "RESISTANCE CLASSES":
                                                            Globals.Analysis.ProfileSummaryRowVariable1 = 1;
                                                            break;
                                                        case "NUMBER OF ANTIBIOTICS":
                                                            Globals.Analysis.ProfileSummaryRowVariable1 = 2;
                                                            break;
                                                        case "NUMBER OF CLASSES":
                                                            Globals.Analysis.ProfileSummaryRowVariable1 = 3;
                                                            break;
                                                    }
                                                    // A profile-based first row never has a time
                                                    // interval.
                                                    Globals.Analysis.ProfileSummaryRowTimeInterval1 = string.Empty;
                                                    Globals.Analysis.ProfileSummaryRowVariable2 = GetDataFieldNumber(s_macroRowVariableRiS2, "", Globals.s_labDataFields);
                                                    Globals.Analysis.ProfileSummaryRowTimeInterval2 = GetTimeIntervalTextShort(ref TempStr2);
                                                    Globals.Analysis.ProfileSummaryRowVariable3 = GetDataFieldNumber(s_macroRowVariableRiS3, "", Globals.s_labDataFields);
                                                    Globals.Analysis.ProfileSummaryRowTimeInterval3 = GetTimeIntervalTextShort(ref TempStr3);
                                                    break;
                                                default:
                                                    // For a data-field first row, the script's row 3 has
                                                    // no slot left and is dropped.
                                                    Globals.Analysis.ProfileSummaryRowVariable1 = 0;
                                                    Globals.Analysis.ProfileSummaryRowTimeInterval1 = string.Empty;
                                                    Globals.Analysis.ProfileSummaryRowVariable2 = GetDataFieldNumber(s_macroRowVariableRiS1, "", Globals.s_labDataFields);
                                                    Globals.Analysis.ProfileSummaryRowTimeInterval2 = GetTimeIntervalTextShort(ref TempStr1);
                                                    Globals.Analysis.ProfileSummaryRowVariable3 = GetDataFieldNumber(s_macroRowVariableRiS2, "", Globals.s_labDataFields);
                                                    Globals.Analysis.ProfileSummaryRowTimeInterval3 = GetTimeIntervalTextShort(ref TempStr2);
                                                    break;
                                            }

                                            // Column defaults to specimen date when it is missing
                                            // or unknown.
                                            Globals.Analysis.ProfileSummaryColumnVariable = GetDataFieldNumber(s_macroColumnVariables, CommonFields.Specimen.SpecimenDate, Globals.s_labDataFields);
                                            Globals.Analysis.ProfileSummaryColumnTimeInterval = GetTimeIntervalTextShort(ref s_macroColTI);
                                            Globals.Analysis.ProfileSummaryShowTables = ifShowTables;
                                            Globals.Analysis.ProfileSummaryShowGraphs = IfShowGraphs;

                                            // The "(Cluster alerts)" marker on the study line sets
                                            // this flag, and a later "Resistance profile clusters"
                                            // line can overwrite it. Whichever line comes last
                                            // wins.
                                            Globals.Analysis.ProfileSummaryClusterDetection = if_clusterSummary;
                                            break;

                                        case "ISOLATE LISTING":
                                        case "ISOLATE LISTING SUMMARY":
                                        case "ISOLATE LISTING AND SUMMARY":
                                            // An option that matches none of the three forms
                                            // leaves Study and LineListingAndSummary as they were.
                                            switch (TheOption.NullSafeUpperInvariant())
                                            {
                                                case "ISOLATE LISTING":
                                                    Globals.Analysis.Study = AnalysisStudyTypes.IsolateListing;
                                                    Globals.Analysis.LineListingAndSummary = false;
                                                    break;
                                                case "ISOLATE LISTING SUMMARY":
                                                    Globals.Analysis.Study = AnalysisStudyTypes.IsolateListingSummary;
                                                    Globals.Analysis.LineListingAndSummary = false;
                                                    break;
                                                case "ISOLATE LISTING AND SUMMARY":
                                                    Globals.Analysis.Study = AnalysisStudyTypes.IsolateListing;
                                                    Globals.Analysis.LineListingAndSummary = true;
                                                    break;
                                            }

                                            // A plain listing turns isolate alerts off here. A
                                            // later "Isolate alerts: Isolate listing" line can
                                            // turn them back on.
                                            if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing)
                                            {
                                                Globals.Analysis.LineListingIsolateAlerts = false;
                                            }

                                            // This flag is set for all three listing forms before
                                            // a plain listing leaves the branch.
                                            Globals.Analysis.LineListingSummaryClusterDetection = if_clusterSummary;

                                            // Only summary forms need rows and columns, so a plain
                                            // listing stops here.
                                            if (Globals.Analysis.Study != AnalysisStudyTypes.IsolateListingSummary && ! Globals.Analysis.LineListingAndSummary ) break;

                                            ParseRowsColumns(ref s_macroColumnVariables, ref s_macroColTI, s_macroParenthesesText, ref s_macroRowVariableRiS1, ref s_macroRowVariableRiS2, ref s_macroRowVariableRiS3, ref TempStr1, ref TempStr2, ref TempStr3);
                                            // Row 1 falls back to the organism field when it is
                                            // missing or unknown. Rows 2 and 3 have no fallback.
                                            Globals.Analysis.ListingSummaryRowVariable1 = GetDataFieldNumber(s_macroRowVariableRiS1, CommonFields.Microbiology.Organism, Globals.s_labDataFields);
                                            Globals.Analysis.ListingSummaryRowTimeInterval1 = GetTimeIntervalTextShort(ref TempStr1);
                                            Globals.Analysis.ListingSummaryRowVariable2 = GetDataFieldNumber(s_macroRowVariableRiS2, "", Globals.s_labDataFields);
                                            Globals.Analysis.ListingSummaryRowTimeInterval2 = GetTimeIntervalTextShort(ref TempStr2);
                                            Globals.Analysis.ListingSummaryRowVariable3 = GetDataFieldNumber(s_macroRowVariableRiS3, "", Globals.s_labDataFields);
                                            Globals.Analysis.ListingSummaryRowTimeInterval3 = GetTimeIntervalTextShort(ref TempStr3);

                                            // With no column given, the summary defaults to
                                            // specimen date by month.
                                            if (string.IsNullOrEmpty(s_macroColumnVariables))
                                            {
                                                // The column texts are overwritten in place. A
                                                // listing summary with no column therefore ends up
                                                // with specimen date and "MONTH" before the lookups
                                                // below.
                                                s_macroColumnVariables = CommonFields.Specimen.SpecimenDate;
                                                s_macroColTI = "MONTH";
                                            }
                                            Globals.Analysis.ListingSummaryColumnVariable = GetDataFieldNumber(s_macroColumnVariables, CommonFields.Specimen.SpecimenDate, Globals.s_labDataFields);
                                            Globals.Analysis.ListingSummaryColumnTimeInterval = GetTimeIntervalTextShort(ref s_macroColTI);
                                            Globals.Analysis.LineListingSummaryShowTables = ifShowTables;
                                            Globals.Analysis.LineListingSummaryShowGraphs = IfShowGraphs;
                                            break;

                                        case "CREATE DICTIONARY":
                                            // "Create dictionary" selects the BacTrack study and
                                            // reads nothing from the parentheses.
                                            Globals.Analysis.Study = AnalysisStudyTypes.BacTrack;
                                            break;

                                        case "UNUSUAL ISOLATES":
                                        case "ISOLATE ALERTS":
                                            // "Unusual isolates" and "Isolate alerts" select the
                                            // same study.
                                            Globals.Analysis.Study = AnalysisStudyTypes.IsolateAlerts;
                                            break;

                                        case "CLUSTER ALERTS":
                                            Globals.Analysis.Study = AnalysisStudyTypes.ClusterAlerts;

                                            ParseRowsColumns(ref s_macroColumnVariables, ref s_macroColTI, s_macroParenthesesText, ref s_macroRowVariableRiS1, ref s_macroRowVariableRiS2, ref s_macroRowVariableRiS3, ref TempStr1, ref TempStr2, ref TempStr3);
                                            // Row 1 falls back to organism and the column falls
                                            // back to specimen date. Rows 2 and 3 have no
                                            // fallback.
                                            Globals.Analysis.ClusterAlertsRowVariable1 = GetDataFieldNumber(s_macroRowVariableRiS1, CommonFields.Microbiology.Organism, Globals.s_labDataFields);
                                            Globals.Analysis.ClusterAlertsRowVariable2 = GetDataFieldNumber(s_macroRowVariableRiS2, "", Globals.s_labDataFields);
                                            Globals.Analysis.ClusterAlertsRowVariable3 = GetDataFieldNumber(s_macroRowVariableRiS3, "", Globals.s_labDataFields);
                                            Globals.Analysis.ClusterAlertsColumnVariable = GetDataFieldNumber(s_macroColumnVariables, CommonFields.Specimen.SpecimenDate, Globals.s_labDataFields);
                                            Globals.Analysis.ClusterAlertsColumnTimeInterval = GetTimeIntervalTextShort(ref s_macroColTI);

                                            Globals.Analysis.ClusterAlertsSummaryShowTables = ifShowTables;
                                            Globals.Analysis.ClusterAlertsSummaryShowGraphs = IfShowGraphs;

                                            // The raw first row name is kept as the cluster alerts
                                            // type.
                                            Globals.Analysis.ClusterAlertsType = s_macroRowVariableRiS1;
                                            break;

                                        case "SYNCHRONIZE CLUSTERS":
                                            // Besides selecting the study, this type makes the run
                                            // after the loop call SynchronizeClusters instead of
                                            // RunMacro. A "Begin analysis" line still calls
                                            // RunMacro.
                                            Globals.Analysis.Study = AnalysisStudyTypes.SynchronizeClusters;
                                            break;

                                        case "NOSOCOMIAL LISTING":
                                            Globals.Analysis.Study = AnalysisStudyTypes.NosocomialListing;
                                            break;
                                    }
                                    break;

                                case "STUDY ANTIBIOTICS":
                                    // Index 0 is a placeholder, so a one-slot array means "all
                                    // antibiotics".
                                    if (TheOption.NullSafeUpperInvariant() == "ALL")
                                    {
                                        // Resizing to one slot keeps the placeholder in slot 0 and
                                        // drops every antibiotic after it.
                                        Array.Resize(ref Globals.Analysis.HistogramAntibiotics, 1);
                                    }
                                    else
                                    {
                                        // On the first antibiotic list after a run, the list
                                        // starts afresh instead of adding to the previous
                                        // analysis's antibiotics.
                                        if (IfAntibiotics)
                                        {
                                            // IfAntibiotics is set through the ref parameter of
                                            // RunMacro. After a run, the next list therefore
                                            // replaces the old antibiotics.
                                            Globals.Analysis.HistogramAntibiotics = new int[1];
                                            IfAntibiotics = false;
                                        }

                                        // Names that do not resolve to an antibiotic number are
                                        // skipped. An option where every name is unknown ends up
                                        // as "all antibiotics".
                                        string[] tempAry5 = Strings.Split(TheOption, ",");
                                        // Strings.Split returns a 0-based array, so the loop
                                        // covers every entry from 0 to UBound. "AMP, GEN" gives
                                        // two names.
                                        for (int TempX2 = 0; TempX2 <= Information.UBound(tempAry5, 1); TempX2++)
                                        {
                                            macroAntibioticName = tempAry5[TempX2].Trim();
                                            tempAntibioticNumber = GetAntibioticNumber(ref macroAntibioticName);
                                            if (tempAntibioticNumber > 0)
                                            {
                                                // The array grows by one and the number goes into
                                                // the new last slot. For example, [0] becomes [0,
                                                // n1] and then [0, n1, n2].
                                                Array.Resize(ref Globals.Analysis.HistogramAntibiotics, Globals.Analysis.HistogramAntibiotics.Length + 1);
                                                Globals.Analysis.HistogramAntibiotics[Information.UBound(Globals.Analysis.HistogramAntibiotics, 1)] = tempAntibioticNumber;
                                            }
                                        }
                                    }
                                    // True when only the placeholder slot is left. For example,
                                    // "AMP, XYZ" with only AMP known gives two slots, so this is
                                    // false.
                                    Globals.Analysis.AllAntibiotics = Information.UBound(Globals.Analysis.HistogramAntibiotics, 1) == 0;
                                    break;

                                case "PROFILE ANTIBIOTICS":
                                    // A numeric option is used directly as the profile index. A
                                    // name is looked up from index 1 and gives 0 when not found.
                                    if (int.TryParse(TheOption, out int tempInt))
                                    {
                                        Globals.Analysis.ProfileSelectionNumber = tempInt;
                                    }
                                    else
                                    {
                                        Globals.Analysis.ProfileSelectionNumber = 0;
                                        // Count() - 1 is the last index, so every name after slot
                                        // 0 is compared, trimmed and in any casing. The first
                                        // match wins.
                                        for (int TempX2 = 1; TempX2 <= Globals.s_profileNames.Count() - 1; TempX2++)
                                        {
                                            if (Globals.s_profileNames[TempX2].Trim().NullSafeUpperInvariant() == TheOption.Trim().NullSafeUpperInvariant())
                                            {
                                                Globals.Analysis.ProfileSelectionNumber = TempX2;
                                                break;
                                            }
                                        }
                                    }
                                    break;

                                case "CLUSTER PROFILE ANTIBIOTICS":
                                    // The same rules as "Profile antibiotics" apply, but the
                                    // result is written to the cluster alerts profile selection
                                    // instead.
                                    if (int.TryParse(TheOption, out int tempInt2))
                                    {
                                        Globals.Analysis.ClusterAlertsProfileSelectionNumber = tempInt2;
                                    }
                                    else
                                    {
                                        Globals.Analysis.ClusterAlertsProfileSelectionNumber = 0;
                                        for (int TempX2 = 1; TempX2 <= Globals.s_profileNames.Count() - 1; TempX2++)
                                        {
                                            if (Globals.s_profileNames[TempX2].Trim().NullSafeUpperInvariant() == TheOption.Trim().NullSafeUpperInvariant())
                                            {
                                                Globals.Analysis.ClusterAlertsProfileSelectionNumber = TempX2;
                                                break;
                                            }
                                        }
                                    }
                                    break;

                                case "ORGANISMS":
                                    // After a run, the first organism line replaces the list
                                    // instead of adding to it. Later organism lines in the same
                                    // block add to it.
                                    if (if_macroOrganism)
                                    {
                                        // The list is reset to a single placeholder slot.
                                        // AddOrganismToAnalysisList then adds the organisms from
                                        // this line.
                                        Globals.s_analysisOrganisms = new Organism[1];
                                        if_macroOrganism = false;
                                    }

                                    int organismCount = 0;
                                    // ParseDelimitedLine fills TempAry from index 1, so the loop
                                    // starts at 1.
                                    TorroTec.Misc.ParseDelimitedLine(TheOption, ",", true, ref organismCount, ref TempAry, 0, true);
                                    for (int organismIndex = 1; organismIndex <= Information.UBound(TempAry, 1); organismIndex++)
                                    {
                                        // IfSelectAntibioticFirst is reset for each organism,
                                        // because AddOrganismToAnalysisList takes it by ref and
                                        // may change it.
                                        strOrganism = TempAry[organismIndex];
                                        IfSelectAntibioticFirst = false;
                                        modAnalysisRoutines.AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref strOrganism, ref strOrganismResult, ref IfSelectAntibioticFirst);
                                    }
                                    break;

                                case "DATA FILE":
                                case "DATA FILES":
                                    // After a run, the next data-file line replaces the file list
                                    // and clears the "stop reading files" choice.
                                    if (IfFilesExcluded)
                                    {
                                        // The file list goes back to its single placeholder slot.
                                        Globals.s_analysisFiles = new FileNameInfo[1];
                                        IfFilesExcluded = false;
                                        if_dataFileNotExist = false;
                                    }

                                    // Quick analysis supplies its own files, so script files are
                                    // ignored. A "No" answer in the dialog skips every later
                                    // data-file line as well.
                                    if (TheCallingRoutine == "QUICK_ANALYSIS" || if_dataFileNotExist) break;

                                    int dataFileCount = 0;
                                    // The option is split on commas into TempAry from index 1, so
                                    // each comma-separated entry names one file or file list.
                                    TorroTec.Misc.ParseDelimitedLine(TheOption, ",", true, ref dataFileCount, ref TempAry, 0, true);
                                    for (int dataFileIndex = 1; dataFileIndex <= Information.UBound(TempAry, 1); dataFileIndex++)
                                    {
                                        // Each entry is split into folder and name, with the
                                        // current data folder passed as the base folder.
                                        modDatabaseTools.ExtractFileNamePath(TempAry[dataFileIndex], ref s_macroMultiFilePath, ref s_macroMultiFileName, Globals.s_applicationDataPathCurrent);
                                        bool fileExists = false;

                                        if (modDatabaseTools.FileExists(s_macroMultiFilePath, s_macroMultiFileName, true, ref fileExists))
                                        {
                                            FileNameInfo tempFileName = new FileNameInfo(s_macroMultiFilePath + s_macroMultiFileName);
                                            string tempErrorMessage = "";
                                            // A file that is not a data file may be a file list.
                                            // Its entries are expanded in order and added one by
                                            // one.
                                            if (modDatabaseTools.CheckValidDataFile(tempFileName.FilePath, tempFileName.FileName, ref tempErrorMessage))
                                            {
                                                // The file list grows by one, and Count() - 1 is the
                                                // index of the new last slot.
                                                Array.Resize(ref Globals.s_analysisFiles, Globals.s_analysisFiles.Length + 1);
                                                Globals.s_analysisFiles[Globals.s_analysisFiles.Count() - 1] = tempFileName;
                                            }
                                            else if (modDatabaseTools.CheckValidFileListFile(s_macroMultiFilePath, s_macroMultiFileName))
                                            {
                                                // Both arrays are reset to one slot, so
                                                // AddFileListFiles starts from empty lists for this
                                                // file list.
                                                TMP_File_Path = new string[1];
                                                strMultiFileName = new string[1];

                                                bool tempBool2 = false;
                                                bool if_errorFileNotExist = false;
                                                modDatabaseTools.AddFileListFiles(ref s_macroMultiFilePath, ref s_macroMultiFileName, Globals.s_applicationDataPathCurrent, ref TMP_File_Path, ref strMultiFileName, ref tempBool2, ref listBoxFileNames, ref listBoxFilePaths, ref if_errorFileNotExist, ref modAnalysisRoutines.m1_DisplayMessages);

                                                // Lists returned by AddFileListFiles are filled from
                                                // index 1, so slot 0 is skipped.
                                                for (int listFileIndex = 1; listFileIndex <= Information.UBound(strMultiFileName, 1); listFileIndex++)
                                                {
                                                    Array.Resize(ref Globals.s_analysisFiles, Globals.s_analysisFiles.Length + 1);
                                                    // Entries from a file list are built from a separate
                                                    // name and folder, while a direct data file is built
                                                    // from the joined path.
                                                    Globals.s_analysisFiles[Globals.s_analysisFiles.Count() - 1] = new FileNameInfo(strMultiFileName[listFileIndex], TMP_File_Path[listFileIndex]);
                                                }
                                            }
                                        }
                                        else if (TheCallingRoutine == "DATA_ANALYSIS")
                                        {
                                            if (modAnalysisRoutines.m1_DisplayMessageBoxes)
                                            {
                                                // The Yes/No box shows the full missing path, the
                                                // not-found text and the question of whether to keep
                                                // reading data files.
                                                MsgBoxResult theResult = Interaction.MsgBox($"{TorroTec.TorroTec_Resources.Resources.FileName} = {s_macroMultiFilePath}{s_macroMultiFileName}\r\r{TorroTec.TorroTec_Resources.Resources.TheFileWasNotFound}\r{TorroTec.TorroTec_Resources.Resources.DoYouWantToContinueReadingTheDataFiles}", MsgBoxStyle.YesNo, null);
                                                switch (theResult)
                                                {
                                                    case MsgBoxResult.Yes:
                                                        if_dataFileNotExist = false;
                                                        break;
                                                    case MsgBoxResult.No:
                                                        if_dataFileNotExist = true;
                                                        break;
                                                }
                                            }
                                            else
                                            {
                                                // With message boxes off, a missing file never stops
                                                // the reading of later files.
                                                if_dataFileNotExist = false;
                                            }
                                        }
                                    }
                                    break;

                                case "ISOLATES":
                                    // After a run, the first isolate criterion replaces the
                                    // previous criteria list.
                                    if (IfFilterExcluded)
                                    {
                                        // The criteria list goes back to its single placeholder
                                        // slot before this line adds its criterion.
                                        Globals.s_criteria = new Criteria[1];
                                        IfFilterExcluded = false;
                                    }

                                    // "(Exclude)" turns the criterion into an exclusion.
                                    IfExclude = s_macroParenthesesText.NullSafeUpperInvariant() == "EXCLUDE";

                                    // "LOS_HOSP" is not a lab data field. It is stored with field
                                    // number -1 and its range text taken as written.
                                    if ((strKeywordDetail ?? string.Empty) == "LOS_HOSP")
                                    {
                                        Array.Resize(ref Globals.s_criteria, Globals.s_criteria.Length + 1);
                                        // Ranges are split at the first dash. For example, "10 -
                                        // 20" gives start "10" and end "20". With no dash, i1 is 0
                                        // and Strings.Left gets -1 and throws, so range criteria
                                        // need a dash.
                                        i1 = Strings.InStr(TheOption, "-");
                                        // A ref local writes straight into the new last slot of
                                        // Globals.s_criteria.
                                        ref Criteria losCriteria = ref Globals.s_criteria[Globals.s_criteria.Length - 1];
                                        losCriteria.VariableFieldNumber = -1;
                                        losCriteria.ExcludeIsolate = IfExclude;
                                        losCriteria.DisplayTextEnglish = TheOption;
                                        losCriteria.DisplayText = losCriteria.DisplayTextEnglish;
                                        // For example, "3 - 10" gives the start "3" and the end
                                        // "10". Both are kept as text, not as numbers.
                                        losCriteria.StartTextRange = Strings.Left(TheOption, i1 - 1).Trim();
                                        losCriteria.EndTextRange = Strings.Mid(TheOption, i1 + 1).Trim();
                                    }
                                    else
                                    {
                                        // The criterion is added only for the first field whose
                                        // dbName matches. A name that matches no field adds
                                        // nothing.
                                        for (int fieldNumber = 1; fieldNumber <= Information.UBound(Globals.s_labDataFields, 1); fieldNumber++)
                                        {
                                            // strKeywordDetail is upper-cased, so a field matches
                                            // only when its dbName equals that upper-cased text
                                            // exactly.
                                            if ((strKeywordDetail ?? string.Empty) == (Globals.s_labDataFields[fieldNumber].dbName ?? string.Empty))
                                            {
                                                Array.Resize(ref Globals.s_criteria, Globals.s_criteria.Length + 1);
                                                // The dash position is found for every field type,
                                                // but only the age and date forms read it.
                                                i1 = Strings.InStr(TheOption, "-");
                                                ref Criteria newCriteria = ref Globals.s_criteria[Globals.s_criteria.Length - 1];
                                                newCriteria.VariableFieldNumber = fieldNumber;
                                                newCriteria.ExcludeIsolate = IfExclude;
                                                // The field's dbType picks how the option is read: a
                                                // range or a value list for text fields, or a date
                                                // range for date fields. Other types add the
                                                // criterion with no values.
                                                string strFieldType = Globals.s_labDataFields[newCriteria.VariableFieldNumber].dbType ?? string.Empty;

                                                if (strFieldType == (FieldTypes.Text ?? string.Empty))
                                                {
                                                    string TempStr5 = Globals.s_labDataFields[newCriteria.VariableFieldNumber].dbName ?? string.Empty;
                                                    // Age is a text field but is treated as a range, not
                                                    // as a list of values.
                                                    if (TempStr5 == (CommonFields.Origin.Age ?? string.Empty))
                                                    {
                                                        newCriteria.DisplayTextEnglish = TheOption;
                                                        newCriteria.DisplayText = newCriteria.DisplayTextEnglish;
                                                        // For example, "0 - 14" gives StartAge "0" and
                                                        // EndAge "14", both kept as text.
                                                        newCriteria.StartAge = Strings.Left(TheOption, i1 - 1).Trim();
                                                        newCriteria.EndAge = Strings.Mid(TheOption, i1 + 1).Trim();
                                                    }
                                                    else if (TempStr5 == (CommonFields.Specimen.SpecimenType ?? string.Empty))
                                                    {
                                                        int specimenCount = 0;
                                                        // TempAry is overwritten here and holds the specimen
                                                        // codes from index 1.
                                                        TorroTec.Misc.ParseDelimitedLine(TheOption, ",", true, ref specimenCount, ref TempAry, 0, true);

                                                        for (int i3 = 1; i3 <= Information.UBound(TempAry, 1); i3++)
                                                        {
                                                            string strText = "";
                                                            // Specimen codes are converted for the displayed
                                                            // text. The English display text keeps the script's
                                                            // own codes.
                                                            TempStr6 = modAnalysisRoutines.GetSpecimenCodeLanguage(ref strText, ref TempAry[i3]);
                                                            // TextValues is tab-delimited and has a tab at each
                                                            // end. For example, "A, B" gives "\tA\tB\t", so
                                                            // every value can be matched as "\tvalue\t".
                                                            newCriteria.TextValues += "\t" + TempStr6;
                                                            newCriteria.DisplayText += TempStr6;
                                                            // The English text gets the codes exactly as the
                                                            // script wrote them, separated by commas in the same
                                                            // way.
                                                            newCriteria.DisplayTextEnglish += TempAry[i3];
                                                            if (i3 != Information.UBound(TempAry, 1))
                                                            {
                                                                newCriteria.DisplayText += ", ";
                                                                newCriteria.DisplayTextEnglish += ", ";
                                                            }
                                                        }
                                                        // The closing tab completes the form "\tvalue\t" for
                                                        // the last value as well.
                                                        newCriteria.TextValues += "\t";
                                                    }
                                                    else
                                                    {
                                                        int textValueCount = 0;
                                                        TorroTec.Misc.ParseDelimitedLine(TheOption, ",", true, ref textValueCount, ref TempAry, 0, true);
                                                        for (int i2 = 1; i2 <= Information.UBound(TempAry, 1); i2++)
                                                        {
                                                            // Other text fields use the values as written, with
                                                            // no code conversion. For example, "ICU, ER" gives
                                                            // TextValues "\tICU\tER\t" and DisplayText "ICU,
                                                            // ER".
                                                            newCriteria.TextValues += "\t" + TempAry[i2];
                                                            newCriteria.DisplayText += TempAry[i2];
                                                            if (i2 != Information.UBound(TempAry, 1))
                                                            {
                                                                newCriteria.DisplayText += ", ";
                                                            }
                                                        }
                                                        newCriteria.TextValues += "\t";
                                                        // The English text is a plain copy, because nothing
                                                        // was converted.
                                                        newCriteria.DisplayTextEnglish = newCriteria.DisplayText;
                                                    }
                                                }
                                                else if (strFieldType == (FieldTypes.Date_ ?? string.Empty))
                                                {
                                                    // If either date fails to parse, the criterion is
                                                    // still added but has no dates or display text.
                                                    if (DateTime.TryParse(Strings.Left(TheOption, i1 - 1).Trim(), out DateTime startDate) && DateTime.TryParse(Strings.Mid(TheOption, i1 + 1).Trim(), out DateTime endDate))
                                                    {
                                                        newCriteria.StartDate = startDate;
                                                        newCriteria.EndDate = endDate;
                                                        // For example, those dates display as "1-Jan-2023 --
                                                        // 31-Dec-2023".
                                                        newCriteria.DisplayText = startDate.ToInvarientString("d-MMM-yyyy") + " -- " + endDate.ToInvarientString("d-MMM-yyyy");
                                                    }
                                                }
                                                // Only the first field with a matching dbName gets
                                                // the criterion.
                                                break;
                                            }
                                        }
                                    }

                                    // For GLASS, restrict the isolates to the requested year
                                    if (GLASS_UseDateFilter && GLASS_Year != -1)
                                    {
                                        // GLASS_Year has to be a year the DateTime constructor
                                        // accepts, 1 to 9999, or the constructor throws.
                                        DateTime dateLowerBound = new DateTime(GLASS_Year, 1, 1); // Jan 1
                                        // Covers the whole calendar year. For example, 2023 gives
                                        // 1-Jan-2023 to 31-Dec-2023.
                                        DateTime dateUpperBound = dateLowerBound.AddYears(1).AddDays(-1); // Dec 31

                                        // Overrides are used only when both are set and in order.
                                        // Otherwise the full year is kept.
                                        if (GLASS_StartDateOverride != default(DateTime) && 
                                            GLASS_EndDateOverride != default(DateTime) && 
                                            GLASS_StartDateOverride <= GLASS_EndDateOverride)
                                        {
                                            dateLowerBound = GLASS_StartDateOverride;
                                            dateUpperBound = GLASS_EndDateOverride;
                                        }

                                        // Stays 0 when no override is given and no field is named
                                        // specimen date.
                                        int dateFieldIndex = 0;

                                        // An explicit field index takes priority over the specimen
                                        // date lookup. If the lookup finds nothing, the index
                                        // stays 0.
                                        if (GLASS_VariableOverride > 0)
                                        {
                                            dateFieldIndex = GLASS_VariableOverride;
                                        }
                                        else
                                        {
                                            // Count() - 1 is the last index, so slot 0 is skipped.
                                            for (int fieldIndex = 1; fieldIndex <= Globals.s_labDataFields.Count() - 1; fieldIndex++)
                                            {
                                                // Search for the index of the specimen date field
                                                if ((Globals.s_labDataFields[fieldIndex].dbName ?? string.Empty) == (CommonFields.Specimen.SpecimenDate ?? string.Empty))
                                                {
                                                    dateFieldIndex = fieldIndex;
                                                    break;
                                                }
                                            }
                                        }
                                        
                                        // Create the Criteria for the requested year
                                        string dateDisplayText = string.Format("{0} -- {1}", dateLowerBound.ToInvarientString("d-MMM-yyyy"), dateUpperBound.ToInvarientString("d-MMM-yyyy"));

                                        // The new criterion leaves ExcludeIsolate at its default.
                                        // It holds only the date range and the field number.
                                        Criteria glassYearCriteria = new Criteria()
                                        {
                                            StartDate = dateLowerBound,
                                            EndDate = dateUpperBound,
                                            VariableFieldNumber = dateFieldIndex,
                                            DisplayText = dateDisplayText,
                                            DisplayTextEnglish = dateDisplayText
                                        };

                                        // Check if there is an existing date range criteria to replace, add if not found
                                        int existingCriteriaIndex = -1;

                                        // Slot 0 is a placeholder, so the search starts at 1. Only
                                        // the first criterion on the same field is replaced.
                                        for (int criteriaIndex = 1; criteriaIndex <= Globals.s_criteria.Count() - 1; criteriaIndex++)
                                        {
                                            if (Globals.s_criteria[criteriaIndex].VariableFieldNumber == dateFieldIndex)
                                            {
                                                existingCriteriaIndex = criteriaIndex;
                                                break;
                                            }
                                        }

                                        // The search starts at 1, so any match is above 0.
                                        if (existingCriteriaIndex > 0)
                                        {
                                            // Replace the criteria
                                            Globals.s_criteria[existingCriteriaIndex] = glassYearCriteria;
                                        }
                                        else
                                        {
                                            // Add to the collection
                                            int total = Globals.s_criteria.Count();
                                            Array.Resize(ref Globals.s_criteria, total + 1);
                                            Globals.s_criteria[total] = glassYearCriteria;
                                        }
                                    }
                                    break;

                                case "CLUSTER INPUT DATABASE":
                                    // Double quotes are stripped so that quoted paths with spaces
                                    // can be used.
                                    Globals.s_analysisClusterDetectionOptions.ClusterInputDatabase = TheOption.Replace("\"", string.Empty);
                                    break;

                                case "CLUSTER OUTPUT FILE":
                                    // Double quotes are stripped in the same way as for the input
                                    // database.
                                    Globals.s_analysisClusterDetectionOptions.ClusterOutputFile = TheOption.Replace("\"", string.Empty);
                                    break;

                                case "CLUSTER OUTPUT TYPE":
                                    // The output type is stored upper-cased.
                                    Globals.s_analysisClusterDetectionOptions.ClusterOutputType = TheOption.NullSafeUpperInvariant();
                                    break;

                                case "ANTIBIOTICS":
                                    // After a run, the antibiotic criteria start afresh. Slot 0
                                    // keeps its own one-slot antibiotic array.
                                    if (IfDrugsExcluded)
                                    {
                                        Globals.s_drugCriteria = new Criteria[1];
                                        Globals.s_drugCriteriaAbridged = new Criteria[1];
                                        IfDrugsExcluded = false;

                                        // Slot 0 of each list gets its own one-slot
                                        // AntibioticNumbers array.
                                        Globals.s_drugCriteria[0].AntibioticNumbers = new int[1];
                                        Globals.s_drugCriteriaAbridged[0].AntibioticNumbers = new int[1];
                                    }

                                    // strKeywordDetail holds the antibiotic name from
                                    // "Antibiotics: <name>" on this same line.
                                    tempAntibioticNumber = GetAntibioticNumber(ref strKeywordDetail);
                                    // An unknown antibiotic means the whole line is ignored.
                                    if (tempAntibioticNumber <= 0) break;

                                    // The display text starts as the whole option, for example
                                    // ">=16, <=32".
                                    strAntibioticDisplayText = TheOption;

                                    int comparisonCount = 0;
                                    // The option is split on commas into TempAry from index 1. For
                                    // example, "=R, =I" gives the entries "=R" and "=I".
                                    TorroTec.Misc.ParseDelimitedLine(strAntibioticDisplayText, ",", true, ref comparisonCount, ref TempAry, 0, true);
                                    strAntibioticTextValues = string.Empty;

                                    // Reset once per line. Once a value sets it, it stays set for
                                    // the rest of the line.
                                    IfNoQualRationale = false;
                                    for (int comparisonIndex = 1; comparisonIndex <= Information.UBound(TempAry, 1); comparisonIndex++)
                                    {
                                        // The value starts at 0 for each entry, so the named forms
                                        // S, R, I, NS, NR, TESTED and NOT_TESTED always carry 0.
                                        sngComparisonValue = 0f;
                                        // Each comparison value drops its first character before
                                        // the name test. For example, "=S" and ">R" both reach "S"
                                        // and "R". Anything else falls through to the operator
                                        // parser.
                                        switch (Strings.Mid(TempAry[comparisonIndex].NullSafeUpperInvariant(), 2))
                                        {
                                            case "S":
                                                strComparisonType = ((int)AntibioticComparisonType.Susceptible).ToString();
                                                break;
                                            case "R":
                                                strComparisonType = ((int)AntibioticComparisonType.Resistant).ToString();
                                                break;
                                            case "I":
                                                strComparisonType = ((int)AntibioticComparisonType.Intermediate).ToString();
                                                break;
                                            case "NS":
                                                strComparisonType = ((int)AntibioticComparisonType.NonSusceptible).ToString();
                                                break;
                                            case "NR":
                                                strComparisonType = ((int)AntibioticComparisonType.NonResistant).ToString();
                                                break;
                                            case "TESTED":
                                                strComparisonType = ((int)AntibioticComparisonType.Tested).ToString();
                                                // "=TESTED" and "=NOT_TESTED" replace the whole
                                                // display text with the localized word.
                                                strAntibioticDisplayText = TorroTec.TorroTec_Resources.Resources.Tested;
                                                break;
                                            case "NOT_TESTED":
                                                strComparisonType = ((int)AntibioticComparisonType.NotTested).ToString();
                                                strAntibioticDisplayText = TorroTec.TorroTec_Resources.Resources.NotTested;
                                                break;
                                            default:
                                                // The two-character operators are tested before the
                                                // one-character ones. For example, "<=4" gives
                                                // LessThanOrEqual with the value 4, and not LessThan
                                                // with "=4".
                                                switch (Strings.Left(TempAry[comparisonIndex], 2))
                                                {
                                                    case ">=":
                                                        strComparisonType = ((int)AntibioticComparisonType.GreaterThanOrEqual).ToString();
                                                        // Conversion.Val reads the leading number and gives
                                                        // 0 if there is none. For example, ">=16" gives 16.
                                                        sngComparisonValue = (float)Conversion.Val(Strings.Mid(TempAry[comparisonIndex], 3));
                                                        break;
                                                    case "<=":
                                                        strComparisonType = ((int)AntibioticComparisonType.LessThanOrEqual).ToString();
                                                        sngComparisonValue = (float)Conversion.Val(Strings.Mid(TempAry[comparisonIndex], 3));
                                                        break;
                                                    default:
                                                        switch (Strings.Left(TempAry[comparisonIndex], 1))
                                                        {
                                                            case ">":
                                                                strComparisonType = ((int)AntibioticComparisonType.GreaterThan).ToString();
                                                                // For example, ">8" gives GreaterThan with the value
                                                                // 8.
                                                                sngComparisonValue = (float)Conversion.Val(Strings.Mid(TempAry[comparisonIndex], 2));
                                                                break;
                                                            case "<":
                                                                strComparisonType = ((int)AntibioticComparisonType.LessThan).ToString();
                                                                sngComparisonValue = (float)Conversion.Val(Strings.Mid(TempAry[comparisonIndex], 2));
                                                                break;
                                                            case "=":
                                                                strComparisonType = ((int)AntibioticComparisonType.Equal).ToString();
                                                                // For example, "=16" gives Equal with the value 16.
                                                                // "=S" and the other names never get here, because
                                                                // the name test above catches them first.
                                                                sngComparisonValue = (float)Conversion.Val(Strings.Mid(TempAry[comparisonIndex], 2));
                                                                break;
                                                            default:
                                                                // A value with no known form marks the whole line as
                                                                // invalid, and it is dropped after the loop.
                                                                IfNoQualRationale = true;
                                                                break;
                                                        }
                                                        break;
                                                }
                                                break;
                                        }

                                        if (!IfNoQualRationale)
                                        {
                                            // synthesize user antibiotic phenotype to create tab-delimit text values
                                            strAntibioticTextValues += "\t" + strComparisonType + "\t" + sngComparisonValue.ToString();
                                        }
                                    }

                                    if (!string.IsNullOrEmpty(strAntibioticTextValues))
                                    {
                                        // The closing tab is added only when at least one value
                                        // was appended.
                                        strAntibioticTextValues += "\t";
                                    }

                                    if (IfNoQualRationale) break;

                                    // Only the abridged list gets new entries. Slot 0 stays as
                                    // placed by the reset above.
                                    Array.Resize(ref Globals.s_drugCriteriaAbridged, Globals.s_drugCriteriaAbridged.Length + 1);
                                    // Each new abridged entry gets its own one-slot
                                    // AntibioticNumbers array and carries the antibiotic in
                                    // AntibioticNumber.
                                    Globals.s_drugCriteriaAbridged[Globals.s_drugCriteriaAbridged.Count() - 1].AntibioticNumbers = new int[1];
                                    Globals.s_drugCriteriaAbridged[Globals.s_drugCriteriaAbridged.Count() - 1].AntibioticNumber = tempAntibioticNumber;
                                    Globals.s_drugCriteriaAbridged[Globals.s_drugCriteriaAbridged.Count() - 1].DisplayText = strAntibioticDisplayText;
                                    Globals.s_drugCriteriaAbridged[Globals.s_drugCriteriaAbridged.Count() - 1].DisplayTextEnglish = strAntibioticDisplayText;
                                    Globals.s_drugCriteriaAbridged[Globals.s_drugCriteriaAbridged.Count() - 1].TextValues = strAntibioticTextValues;
                                    break;

                                case "OUTPUT":
                                    // Screen output needs no file information, so the rest of the
                                    // branch is skipped.
                                    if ((TheOption.NullSafeUpperInvariant() ?? string.Empty) == (DataFileFormats.Screen ?? string.Empty))
                                    {
                                        Globals.Analysis.OutputMode = OutputModes.Screen;
                                        break;
                                    }

                                    // Reset for each output line.
                                    IfOutputFile = false;
                                    // Options ending in "file" or "path" name a format. The last
                                    // four characters are cut off to get the format name.
                                    if ((Strings.Right(TheOption, 4).NullSafeUpperInvariant() == "FILE") ||
                                        (Strings.Right(TheOption, 4).NullSafeUpperInvariant() == "PATH"))
                                    {
                                        IfOutputFile = true;
                                    }

                                    if (IfOutputFile)
                                    {
                                        // File mode is set before the format lookup. An unknown
                                        // format or an empty file list switches back to screen
                                        // output below.
                                        Globals.Analysis.OutputMode = OutputModes.File;
                                        // Cleared so that a name matching no format leaves the
                                        // format empty.
                                        s_analysisExportFiles.OutputFileFormat = string.Empty;
                                        s_macroFileName = Strings.Left(TheOption, Strings.Len(TheOption) - 4).Trim();

                                        // Any format name containing "CALNEVIO" makes the output
                                        // use that folder structure.
                                        s_analysisExportFiles.OutputToCALNEVIOStructure = s_macroFileName.ToUpperInvariant().Contains( "CALNEVIO" );

                                        // The format names are compared in any casing, starting at
                                        // index 1.
                                        for (int formatIndex = 1; formatIndex <= Information.UBound(Globals.s_outputFormats, 1); formatIndex++)
                                        {
                                            if (Globals.s_outputFormats[formatIndex].Name.NullSafeUpperInvariant() == s_macroFileName.NullSafeUpperInvariant())
                                            {
                                                // For "DATA_ANALYSIS", PDF output becomes screen
                                                // output, and its file list is discarded.
                                                if (Globals.s_outputFormats[formatIndex].Name == DataFileFormats.PDF && TheCallingRoutine == "DATA_ANALYSIS")
                                                {
                                                    s_analysisExportFiles.OutputFileFormat = DataFileFormats.Screen;
                                                    // Clearing the parentheses makes the parse below
                                                    // find no entries. The zero case then switches to
                                                    // screen output and empties the format.
                                                    s_macroParenthesesText = string.Empty;
                                                    break;
                                                }
                                                s_analysisExportFiles.OutputFileFormat = Globals.s_outputFormats[formatIndex].Name;
                                                break;
                                            }
                                        }
                                    }

                                    // An unknown format leaves OutputFileFormat empty, and the
                                    // output falls back to the screen.
                                    if (!string.IsNullOrEmpty(s_analysisExportFiles.OutputFileFormat))
                                    {
                                        // DHIS2 output skips the parentheses. Its files come from
                                        // "DHIS2: Output filename" lines instead.
                                        if (s_analysisExportFiles.OutputFileFormat != DataFileFormats.DHIS2)
                                        {
                                            int exportFileCount = 0;
                                            // Up to two export files are read from the
                                            // parentheses. NumExportFiles is the count of entries,
                                            // because the parser fills from index 1.
                                            TorroTec.Misc.ParseDelimitedLine(s_macroParenthesesText, ",", true, ref exportFileCount, ref TempAry, 2, true);
                                            // Because the parser fills from index 1, UBound equals
                                            // the number of entries. For example, "(a.xlsx,
                                            // b.csv)" gives 2.
                                            s_analysisExportFiles.NumExportFiles = Information.UBound(TempAry, 1);
                                            switch (s_analysisExportFiles.NumExportFiles)
                                            {
                                                // A file format with no file named falls back to
                                                // screen output.
                                                case 0:
                                                    Globals.Analysis.OutputMode = OutputModes.Screen;
                                                    s_analysisExportFiles.OutputFileFormat = string.Empty;
                                                    break;

                                                case 1:
                                                    // A folder target must already exist. A trailing
                                                    // separator is added before the check, so "C:\Out"
                                                    // and "C:\Out\" give the same result.
                                                    if (s_analysisExportFiles.OutputFileFormat == DataFileFormats.Folder)
                                                    {
                                                        s_analysisExportFiles.FirstExportFilePath = string.Empty;
                                                        // TempStr2 is reused here to hold the trimmed folder
                                                        // path.
                                                        TempStr2 = TempAry[1].Trim();
                                                        if (!string.IsNullOrEmpty(TempStr2))
                                                        {
                                                            if (!TempStr2.EndsWith(Path.DirectorySeparatorChar.ToString()))
                                                            {
                                                                TempStr2 += Path.DirectorySeparatorChar;
                                                            }
                                                            if ((Directory.Exists(TempStr2)))
                                                            {
                                                                // A folder target has a path and no file name.
                                                                s_analysisExportFiles.FirstExportFilePath = TempStr2;
                                                                s_analysisExportFiles.FirstExportFileName = string.Empty;
                                                            }
                                                        }

                                                        if (string.IsNullOrEmpty(s_analysisExportFiles.FirstExportFilePath))
                                                        {
                                                            // A missing or empty folder stops the whole script
                                                            // by throwing.
                                                            throw new Exception(TorroTec.TorroTec_Resources.Resources.TheFolderWasNotFound + "\r\n" + ($"'{TempStr2}'"));
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // A single file is split into folder and name, with
                                                        // the current output folder passed as the base
                                                        // folder.
                                                        modDatabaseTools.ExtractFileNamePath(TempAry[1], ref s_analysisExportFiles.FirstExportFilePath, ref s_analysisExportFiles.FirstExportFileName, Globals.s_applicationOutputPathCurrent);
                                                    }
                                                    break;

                                                case 2:
                                                    // for R-scripts that produce two export files
                                                    modDatabaseTools.ExtractFileNamePath(TempAry[1], ref s_analysisExportFiles.FirstExportFilePath, ref s_analysisExportFiles.FirstExportFileName, Globals.s_applicationOutputPathCurrent);
                                                    modDatabaseTools.ExtractFileNamePath(TempAry[2], ref s_analysisExportFiles.SecondExportFilePath, ref s_analysisExportFiles.SecondExportFileName, Globals.s_applicationOutputPathCurrent);

                                                    // Date tokens use the cluster "as of" date, not
                                                    // today. For example, an as-of date of 2024-03-05
                                                    // turns "[YYYY-MM]" into "2024-03". The longest
                                                    // token is replaced first, so the shorter ones do
                                                    // not split it.
                                                    s_analysisExportFiles.SecondExportFileName = s_analysisExportFiles.SecondExportFileName.Replace("[YYYY-MM-DD]", Globals.s_clusterRunAsOfDate.ToInvarientString("yyyy-MM-dd"));
                                                    s_analysisExportFiles.SecondExportFileName = s_analysisExportFiles.SecondExportFileName.Replace("[YYYY-MM]", Globals.s_clusterRunAsOfDate.ToInvarientString("yyyy-MM"));
                                                    s_analysisExportFiles.SecondExportFileName = s_analysisExportFiles.SecondExportFileName.Replace("[YYYY]", Globals.s_clusterRunAsOfDate.ToInvarientString("yyyy"));
                                                    // "{SessionKey}" is replaced with
                                                    // Globals.SessionKey.
                                                    s_analysisExportFiles.SecondExportFileName = s_analysisExportFiles.SecondExportFileName.Replace("{SessionKey}", Globals.SessionKey);

                                                    break;
                                            }
                                            // The first file name always gets the same token
                                            // replacement, even when zero or two files were given.
                                            s_analysisExportFiles.FirstExportFileName = s_analysisExportFiles.FirstExportFileName.Replace("[YYYY-MM-DD]", Globals.s_clusterRunAsOfDate.ToInvarientString("yyyy-MM-dd"));
                                            s_analysisExportFiles.FirstExportFileName = s_analysisExportFiles.FirstExportFileName.Replace("[YYYY-MM]", Globals.s_clusterRunAsOfDate.ToInvarientString("yyyy-MM"));
                                            s_analysisExportFiles.FirstExportFileName = s_analysisExportFiles.FirstExportFileName.Replace("[YYYY]", Globals.s_clusterRunAsOfDate.ToInvarientString("yyyy"));
                                            s_analysisExportFiles.FirstExportFileName = s_analysisExportFiles.FirstExportFileName.Replace("{SessionKey}", Globals.SessionKey);
                                        }
                                    }
                                    else
                                    {
                                        Globals.Analysis.OutputMode = OutputModes.Screen;
                                    }
                                    break;

                                case "AMASS EXPORT":
                                    // Only "TRUE", in any casing, sets the flag. Any other value
                                    // leaves it as it was and never clears it.
                                    if (!string.IsNullOrWhiteSpace(TheOption) && TheOption.ToUpperInvariant() == "TRUE")
                                    {
                                        s_analysisExportFiles.AMASS_Export = true;
                                    }
                                    break;

                                case "OPTIONS":
                                    // Cleared so that a key without a colon reaches no section.
                                    strOptionsSection = string.Empty;
                                    // The part before ":" picks the section and the part after
                                    // picks the setting. Without a colon, both are empty and
                                    // nothing is set.
                                    i1 = Strings.InStr(strOptionsKeyword, ":");
                                    if (i1 > 0)
                                    {
                                        // For example, "OVERALL: USE EXPERT RULES" has its colon
                                        // at 8, which gives the section "OVERALL" and the key "USE
                                        // EXPERT RULES".
                                        strOptionsSection = Strings.Left(strOptionsKeyword, i1 - 1).Trim();
                                        strOptionsKeyword = Strings.Mid(strOptionsKeyword, i1 + 1).Trim();
                                    }
                                    else
                                    {
                                        strOptionsKeyword = string.Empty;
                                    }

                                    // backward compatibility for earlier version of Macro
                                    strOptionsSection = strOptionsSection.NullSafeUpperInvariant().Replace("%RIS AND HISTOGRAMS", "%RIS AND TEST MEASUREMENTS");

                                    // Both the section and the key were upper-cased when the
                                    // keyword was split, so the labels below are upper-case.
                                    switch (strOptionsSection)
                                    {
                                        case "OVERALL":
                                            switch (strOptionsKeyword)
                                            {
                                                case "USE EXPERT INTERPRETATION":
                                                case "USE EXPERT RULES":
                                                    // As with every true/false setting in this method,
                                                    // only "TRUE" in any casing gives true. Any other
                                                    // text, such as "Yes", gives false.
                                                    s_analysisOptions.UseExpertInterpretations = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "USE DYNAMIC BREAKPOINTS":
                                                    s_analysisOptions.UseDynamicBreakpoints = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                            }
                                            break;
                                        case "%RIS AND TEST MEASUREMENTS":
                                            switch (strOptionsKeyword)
                                            {   // OPTIONS, %RIS AND TEST MEASUREMENTS: keyword = value
                                                case "NUMBER OF ISOLATES":
                                                    s_analysisOptions.RISCounts = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "COMBINE TEST METHODS":
                                                    s_analysisOptions.CombineTestMethods = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    // Spaces are removed so that "MIC > Disk > Etest"
                                                    // matches. An unknown order keeps the previous
                                                    // priority.
                                                    s_macroParenthesesText = s_macroParenthesesText.Replace(" ", string.Empty);
                                                    switch (s_macroParenthesesText.NullSafeUpperInvariant())
                                                    {
                                                        case "ETEST>MIC>DISK":
                                                            // The six orders map to the priorities 0 to 5 in the
                                                            // order listed.
                                                            s_analysisOptions.CombineTestMethodsPriority = 0;
                                                            break;
                                                        case "ETEST>DISK>MIC":
                                                            s_analysisOptions.CombineTestMethodsPriority = 1;
                                                            break;
                                                        case "MIC>ETEST>DISK":
                                                            s_analysisOptions.CombineTestMethodsPriority = 2;
                                                            break;
                                                        case "MIC>DISK>ETEST":
                                                            s_analysisOptions.CombineTestMethodsPriority = 3;
                                                            break;
                                                        case "DISK>ETEST>MIC":
                                                            s_analysisOptions.CombineTestMethodsPriority = 4;
                                                            break;
                                                        case "DISK>MIC>ETEST":
                                                            s_analysisOptions.CombineTestMethodsPriority = 5;
                                                            break;
                                                    }
                                                    break;
                                                case "LINES":
                                                    // QC lines are on only for "Quality control". The
                                                    // strain is taken from the text in parentheses.
                                                    s_analysisOptions.HistogramQCLines = TheOption.NullSafeUpperInvariant() == "QUALITY CONTROL";
                                                    s_analysisOptions.HistogramQCStrain = s_macroParenthesesText;
                                                    break;
                                                case "MIC PANEL":
                                                    // Naming a panel always turns MIC panels on, even
                                                    // when the panel text is empty.
                                                    s_analysisOptions.HistogramEnableMICPanels = true;
                                                    s_analysisOptions.HistogramMICPanel = TheOption;
                                                    break;
                                                case "SHOW LEGEND":
                                                    s_analysisOptions.HistogramShowLegend = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "DO NOT ROUND HALF-DILUTIONS":
                                                    s_analysisOptions.DoNotRoundHalfDilutions = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "DISK DIFFUSION RANGE":
                                                case "MIC RANGE":
                                                    string TempStr10 = TheOption;
                                                    i1 = Strings.InStr(TempStr10, "-");
                                                    // With no dash, the previous range values are kept.
                                                    // A reversed range such as "30-10" resets both to 0.
                                                    if (i1 > 0)
                                                    {
                                                        // For example, "10-30" has its dash at 3, so Left 2
                                                        // gives 10 and Mid from 4 gives 30. Conversion.Val
                                                        // reads the leading number of each half.
                                                        sngLow = (float)Conversion.Val(Strings.Left(TempStr10, i1 - 1));
                                                        sngHigh = (float)Conversion.Val(Strings.Mid(TempStr10, i1 + 1));
                                                        if (sngLow > sngHigh)
                                                        {
                                                            sngLow = 0f;
                                                            sngHigh = 0f;
                                                        }
                                                    }
                                                    if (strOptionsKeyword == "DISK DIFFUSION RANGE")
                                                    {
                                                        // The disk low bound is stored 2 below the value
                                                        // given. For example, "10-30" gives a low of 8 and a
                                                        // high of 30.
                                                        s_analysisOptions.LowDiskValue = (int)Math.Round((double)(sngLow - 2f));
                                                        s_analysisOptions.HighDiskValue = (int)Math.Round((double)sngHigh);
                                                    }
                                                    else
                                                    {
                                                        // MIC bounds are stored as read, with no rounding or
                                                        // offset.
                                                        s_analysisOptions.LowMicValue = sngLow;
                                                        s_analysisOptions.HighMicValue = sngHigh;
                                                    }
                                                    break;
                                                case "ENFORCE MINIMUM NUMBER OF ISOLATES":
                                                    s_analysisOptions.RIS_EnableMinimumNumberOfIsolates = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "MINIMUM NUMBER OF ISOLATES":
                                                    string string22MinNumber = TheOption;

                                                    // The placeholder takes the value passed in by the
                                                    // caller.
                                                    if (string22MinNumber == "{MinimumNumberOfIsolates}")
                                                    {
                                                        // The caller's value is turned into invariant text
                                                        // so that it can go through the same parsing as a
                                                        // literal number.
                                                        string22MinNumber = antibiogramMinimumNumberOfIsolates.ToInvariant();
                                                    }

                                                    // The value is clamped to 1..100. For example, 0
                                                    // becomes 1 and 250 becomes 100.
                                                    s_analysisOptions.RIS_MinimumNumberOfIsolates = Math.Min(100, Math.Max(1, string22MinNumber.ToInvariantInt()));
                                                    break;
                                                case "ENFORCE MINIMUM PERCENTAGE OF ISOLATES":
                                                    s_analysisOptions.RIS_EnableMinimumPercentageOfIsolates = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "MINIMUM PERCENTAGE OF ISOLATES":
                                                    string string22MinPercentage = TheOption;

                                                    if (string22MinPercentage == "{MinimumPercentageOfIsolates}")
                                                    {
                                                        string22MinPercentage = antibiogramMinimumPercentageOfIsolates.ToInvariant();
                                                    }

                                                    // The percentage is clamped to 1..100 in the same
                                                    // way.
                                                    s_analysisOptions.RIS_MinimumPercentageOfIsolates = Math.Min(100, Math.Max(1, string22MinPercentage.ToInvariantInt()));

                                                    break;
                                            }
                                            break;
                                        case "SCATTERPLOT":
                                            switch (strOptionsKeyword)
                                            {
                                                case "NUMBER OF ISOLATES":
                                                    s_analysisOptions.ScatterPlotCounts = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "REGRESSION LINE":
                                                    s_analysisOptions.RegressionLine = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                            }
                                            break;
                                        case "ISOLATE LISTING":
                                            switch (strOptionsKeyword)
                                            {
                                                case "TEST INTERPRETATIONS":
                                                    s_analysisOptions.LineListTestInterpretations = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "BACTRACK COMMENTS":
                                                    // This writes the same alert flag as "Isolate
                                                    // alerts: Low frequency". Whichever line comes last
                                                    // wins.
                                                    s_analysisAlerts.ShowLowFrequencyAlerts = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "ENCRYPT PATIENT INFORMATION":
                                                    s_analysisOptions.EncryptPatientInfo = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "SUMMARY BY ISOLATE":
                                                    s_analysisOptions.LineListSummaryByIsolate = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "ORGANISM GROUP FILE":
                                                    // Double quotes are stripped so that quoted paths
                                                    // can be used.
                                                    s_analysisOptions.OrganismGroupFile = TheOption.Replace("\"", string.Empty);
                                                    break;
                                            }
                                            break;
                                        case "RESISTANCE PROFILES":
                                            switch (strOptionsKeyword)
                                            {
                                                case "SORT BY PATIENT":
                                                    s_analysisOptions.ResistanceProfilesSortVariable = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "GROUP INTERMEDIATE WITH SUSCEPTIBLE":
                                                    s_analysisOptions.ProfileIntWithSusc = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "OMIT IF MISSING ANTIBIOTICS":
                                                    s_analysisOptions.ProfilesOmitWithMissingAbx = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                                case "NUMBER OF MISSING ANTIBIOTICS":
                                                    // Math.Round rounds halves to even, so "2.5" gives 2
                                                    // and "3.5" gives 4.
                                                    s_analysisOptions.ProfilesOmitNumMissingAbx = (int)Math.Round(Conversion.Val(TheOption));
                                                    break;
                                                case "SUMMARY BY ISOLATE":
                                                    s_analysisOptions.ProfileSummaryByIsolate = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                                    break;
                                            }
                                            break;
                                        case "BACTRACK":
                                            switch (strOptionsKeyword.NullSafeUpperInvariant())
                                            {
                                                case "INFREQUENT ORGANISM":
                                                    // The four slots of BacTrackUncommonPerct are fixed
                                                    // by position: infrequent organism, unusual
                                                    // antibiotic, susceptible infrequent and
                                                    // non-susceptible infrequent.
                                                    s_analysisAlerts.BacTrackUncommonPerct[0] = (int)Math.Round(Conversion.Val(TheOption));
                                                    break;
                                                case "UNUSUAL ANTIBIOTIC":
                                                    s_analysisAlerts.BacTrackUncommonPerct[1] = (int)Math.Round(Conversion.Val(TheOption));
                                                    break;
                                                case "SUSCEPTIBLE INFREQUENT":
                                                    s_analysisAlerts.BacTrackUncommonPerct[2] = (int)Math.Round(Conversion.Val(TheOption));
                                                    break;
                                                case "NON-SUSCEPTIBLE INFREQUENT":
                                                    s_analysisAlerts.BacTrackUncommonPerct[3] = (int)Math.Round(Conversion.Val(TheOption));
                                                    break;
                                            }
                                            break;
                                        case "NOSOCOMIAL LISTING":
                                            switch (strOptionsKeyword.NullSafeUpperInvariant())
                                            {
                                                case "SCREEN COLUMN NAME":
                                                    // The column name is stored exactly as written.
                                                    s_analysisOptions.NosocomialListingScreenColumnName = TheOption;
                                                    break;
                                            }
                                            break;
                                    }
                                    break;

                                case "ONE PER PATIENT":
                                    // strOnePerPatientOption comes from the text after "One per
                                    // patient," on this line.
                                    switch (strOnePerPatientOption)
                                    {
                                        case "UNIT":
                                            // The option is cleared first. A unit text that
                                            // matches no mode leaves it unset.
                                            s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.NotSet;

                                            // Relies on the enum order
                                            // ByIsolate..ByTimeIntervalOrPhenotype. The first unit
                                            // text that starts the option wins, and whatever
                                            // follows it, after an optional comma, is the rule.
                                            for (AnalysisOptions.AnalysisDuplicateUnitModes unitMode = AnalysisOptions.AnalysisDuplicateUnitModes.ByIsolate; unitMode <= AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype; unitMode++)
                                            {
                                                switch (unitMode)
                                                {
                                                    case AnalysisOptions.AnalysisDuplicateUnitModes.ByIsolate:
                                                        strParenthesesValue = "BY ISOLATE";
                                                        break;
                                                    case AnalysisOptions.AnalysisDuplicateUnitModes.ByPatient:
                                                        strParenthesesValue = "BY PATIENT";
                                                        break;
                                                    case AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype:
                                                        strParenthesesValue = "BY TIME INTERVAL OR RESISTANCE PHENOTYPE";
                                                        break;
                                                }
                                                if ((Strings.Left(TheOption.Trim(), Strings.Len(strParenthesesValue)).NullSafeUpperInvariant() ?? string.Empty) == (strParenthesesValue ?? string.Empty))
                                                {
                                                    s_analysisOptions.AnalysisDuplicateUnit = unitMode;
                                                    // Traced with "By patient, First isolate": "BY
                                                    // PATIENT" matches, Mid leaves ", First isolate",
                                                    // and the comma test below cuts it to "First
                                                    // isolate".
                                                    strOptionText = Strings.Mid(TheOption.Trim(), Strings.Len(strParenthesesValue) + 1).Trim();
                                                    if (Strings.Left(strOptionText, 1) == ",")
                                                    {
                                                        strOptionText = Strings.Mid(strOptionText, 2).Trim();
                                                    }
                                                    break;
                                                }
                                            }
                                            // If no unit was matched, the rule text is not read.
                                            if ((int)s_analysisOptions.AnalysisDuplicateUnit <= 0) break;
                                            switch (strOptionText.NullSafeUpperInvariant())
                                            {
                                                case "FIRST ISOLATE":
                                                    s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.FirstIsolate;
                                                    break;
                                                case "FIRST ISOLATE WITH ANTIBIOTIC RESULTS":
                                                    s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults;
                                                    break;
                                                case "AVERAGE RESULT BY ANTIBIOTIC":
                                                    s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.AverageResultByAbx;
                                                    break;
                                                case "MOST RESISTANT RESULT BY ANTIBIOTIC":
                                                    s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx;
                                                    break;
                                                case "MOST SUSCEPTIBLE RESULT BY ANTIBIOTIC":
                                                    s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx;
                                                    break;
                                                case "ONE RESULT FOR EACH INTERPRETATION BY ANTIBIOTIC":
                                                    s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx;
                                                    break;
                                                case "FIRST ISOLATE, ADJUSTED":
                                                    s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.FirstIsolate_Adjusted;
                                                    break;
                                                default:
                                                    // The EARS-Net/CAESAR rule is compared with a format
                                                    // constant, not with a fixed string.
                                                    if ((strOptionText.NullSafeUpperInvariant() ?? string.Empty) == (DataFileFormats.EARSNetCAESAR ?? string.Empty))
                                                    {
                                                        s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.EARSNetRules;
                                                    }
                                                    break;
                                            }
                                            break;
                                        case "USE TIME INTERVALS":
                                            // The interval settings are read from the "One per
                                            // patient, <setting>" form, for example "One per
                                            // patient, Use time intervals = True".
                                            s_analysisOptions.EpisodeIntervalUse = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "USE PREVIOUS ISOLATE FOR INTERVALS":
                                            s_analysisOptions.EpisodeIntervalPreviousUse = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "INTERVAL LENGTH WITH PREVIOUS ISOLATE":
                                            // Conversion.Val reads the leading number, so "30
                                            // days" gives 30 and text with no number gives 0.
                                            s_analysisOptions.EpisodeIntervalPrevious = (int)Math.Round(Conversion.Val(TheOption));
                                            break;
                                        case "INTERVAL LENGTH WITH FIRST ISOLATE":
                                            s_analysisOptions.EpisodeIntervalFirst = (int)Math.Round(Conversion.Val(TheOption));
                                            break;
                                        case "USE RESISTANCE PHENOTYPES":
                                            s_analysisOptions.PhenotypeDefinitionUse = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "USE MAJOR DIFFERENCES FOR PHENOTYPES":
                                            s_analysisOptions.PhenotypeDifferencesMajorUse = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "USE ALL ANTIBIOTICS FOR PHENOTYPES":
                                            s_analysisOptions.PhenotypeAntibioticsAllUse = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "ANTIBIOTICS FOR PHENOTYPES":
                                            // After a run, the phenotype antibiotic list starts
                                            // afresh. Each later line adds one antibiotic.
                                            if (IfPhenotypeAntibiotics)
                                            {
                                                // The phenotype list goes back to its single
                                                // placeholder slot.
                                                s_analysisOptions.ByPhenotypeAntibiotics = new int[1];
                                                IfPhenotypeAntibiotics = false;
                                            }

                                            // One antibiotic is read per line. An unknown name
                                            // adds nothing.
                                            tempAntibioticNumber = GetAntibioticNumber(ref TheOption);
                                            if (tempAntibioticNumber > 0)
                                            {
                                                Array.Resize(ref s_analysisOptions.ByPhenotypeAntibiotics, s_analysisOptions.ByPhenotypeAntibiotics.Length + 1);
                                                // The number is written into the new last slot.
                                                s_analysisOptions.ByPhenotypeAntibiotics[Information.UBound(s_analysisOptions.ByPhenotypeAntibiotics, 1)] = tempAntibioticNumber;
                                            }
                                            break;
                                    }
                                    break;

                                case "ISOLATE ALERTS":
                                    // strKeywordDetail comes from the "Isolate alerts: <name>"
                                    // part of this line.
                                    switch (strKeywordDetail)
                                    {
                                        case "ISOLATE LISTING":
                                            // This can turn alerts back on after an isolate
                                            // listing study switched them off.
                                            Globals.Analysis.LineListingIsolateAlerts = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "BACTRACK LISTING":
                                            Globals.Analysis.IsolateAlertListing = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "BACTRACK SUMMARY":
                                            Globals.Analysis.IsolateAlertSummary = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "MICROBIOLOGICAL":
                                            s_analysisAlerts.ShowMicrobiologicalAlerts = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "HIGH PRIORITY":
                                            s_analysisAlerts.HighPriority = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "MEDIUM PRIORITY":
                                            s_analysisAlerts.MediumPriority = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "LOW PRIORITY":
                                            s_analysisAlerts.LowPriority = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "QUALITY CONTROL":
                                            s_analysisAlerts.QualityControl = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "IMPORTANT SPECIES":
                                            s_analysisAlerts.ImportantSpecies = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "IMPORTANT RESISTANCE":
                                            s_analysisAlerts.ImportantResistance = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "SAVE ISOLATE":
                                            s_analysisAlerts.SaveIsolate = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "SEND TO REFERENCE LABORATORY":
                                            s_analysisAlerts.SendToReferenceLaboratory = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "OTHER":
                                            s_analysisAlerts.OtherAlert = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "INFECTION CONTROL":
                                            s_analysisAlerts.InfectionControl = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "THERAPY COMMENT":
                                            s_analysisAlerts.TherapyComment = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "LOW FREQUENCY":
                                            s_analysisAlerts.ShowLowFrequencyAlerts = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "INVALID DATA":
                                            s_analysisAlerts.ShowInvalidData = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            break;
                                        case "USE INTRINSIC RESISTANCE RULES":
                                            s_analysisAlerts.UseIntrinsicResistanceRules = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                            // The engine configuration is created when missing, so
                                            // that this flag can be carried into it.
                                            s_analysisOptions.AMR_EngineConfig = s_analysisOptions.AMR_EngineConfig ?? new AMR_Engine.InterpretationConfiguration();
                                            s_analysisOptions.AMR_EngineConfig.UseIntrinsicResistanceRules = s_analysisAlerts.UseIntrinsicResistanceRules;
                                            break;
                                        case "EXPERT RULE SET":
                                            // The rule sets are split on commas and each name is
                                            // trimmed. For example, "A, B" is stored as [null,
                                            // "A", "B"].
                                            string[] expertRuleSets = TheOption.Split(',');
                                            for (int ruleSetIndex = 0; ruleSetIndex <= expertRuleSets.Count() - 1; ruleSetIndex++)
                                            {
                                                expertRuleSets[ruleSetIndex] = expertRuleSets[ruleSetIndex].Trim();
                                            }
                                            // The rule sets are stored with a null in slot 0, to
                                            // keep the 1-based lists this program uses. The rules
                                            // are then read again straight away.
                                            Globals.Laboratory.PredefinedExpertRuleSets = new string[] { null }.Concat(expertRuleSets).ToArray();
                                            // ExpertRuleSet keeps the whole option upper-cased,
                                            // commas included.
                                            s_analysisAlerts.ExpertRuleSet = TheOption.Trim().NullSafeUpperInvariant();
                                            modConfigurationRoutines.ReadPredefinedExpertRules();
                                            break;
                                    }
                                    break;
                                case "SEPARATE FILES":
                                    // Unlike the "Options" settings, these keywords write straight
                                    // to Globals.Analysis. A later line with the same keyword
                                    // overwrites the earlier value.
                                    Globals.Analysis.SeparateFileUser = TheOption.NullSafeUpperInvariant() == "TRUE";
                                    break;
                                case "GROUP ORGANISMS":
                                    Globals.Analysis.GroupOrganismsUser = TheOption.NullSafeUpperInvariant() == "TRUE";
                                    break;
                                case "EXCLUDE QC":
                                    Globals.Analysis.ExcludeQC = TheOption.NullSafeUpperInvariant() == "TRUE";
                                    break;
                                case "EXCLUDE SCREENING ISOLATES":
                                    Globals.Analysis.ExcludeScreening = TheOption.NullSafeUpperInvariant() == "TRUE";
                                    break;
                                case "ISOLATES SATISFY AT LEAST ONE OF THE CRITERIA":
                                    Globals.Analysis.OrCriteria = TheOption.NullSafeUpperInvariant() == "TRUE";
                                    break;
                                case "RESISTANCE PROFILE CLUSTERS":
                                    // This writes the same flag as the "(Cluster alerts)" marker
                                    // on a resistance profiles study line. The later of the two
                                    // lines wins.
                                    Globals.Analysis.ProfileSummaryClusterDetection = (TheOption.NullSafeUpperInvariant() == "TRUE");
                                    break;
                                case "CLUSTER ALERTS":
                                    switch (strClusterAlertsOption)
                                    {
                                        case "ANALYSIS METHOD":
                                            // Method indexes are converted to
                                            // ClusterAnalysisMethod, so the algorithm list must be
                                            // in the same order as that enum.
                                            for (int methodIndex = 0; methodIndex <= Globals.s_clusterDetectionAlgorithms.Count() - 1; methodIndex++)
                                            {
                                                if ((ClusterDetectionAlgorithms.MapClusterAnalysisMethodToMacroText((ClusterAnalysisMethod)methodIndex).NullSafeUpperInvariant() ?? string.Empty) == (TheOption.NullSafeUpperInvariant() ?? string.Empty))
                                                {
                                                    s_analysisClusterDetectionOptions.AnalysisMethod = (ClusterAnalysisMethod)methodIndex;
                                                    break;
                                                }
                                            }
                                            // Retrospective/prospective type is read only for the
                                            // methods listed here. Other methods stop here.
                                            if (s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpaceTimePermutation && s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpaceTimePoisson && s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.TemporalPoisson && s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpaceTimeUniform && s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.TemporalUniform && s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.TemporalMultinomial && s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpaceTimeMultinomial && s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpatialMultinomial) break;
                                            // The type comes from the parentheses. For example,
                                            // "(Prospective)" gives Prospective, and any other
                                            // text leaves AnalysisType unchanged.
                                            switch (s_macroParenthesesText.NullSafeUpperInvariant())
                                            {
                                                case "RETROSPECTIVE":
                                                    s_analysisClusterDetectionOptions.AnalysisType = ClusterAnalysisType.Retrospective;
                                                    break;
                                                case "PROSPECTIVE":
                                                    s_analysisClusterDetectionOptions.AnalysisType = ClusterAnalysisType.Prospective;
                                                    break;
                                                case "SIMULATED PROSPECTIVE":
                                                    s_analysisClusterDetectionOptions.AnalysisType = ClusterAnalysisType.SimulatedProspective;
                                                    break;
                                            }
                                            break;
                                        case "START DATE":
                                            // Type 0 means the start follows the first isolate
                                            // found. Type 1 means a fixed StartDate.
                                            if (TheOption.NullSafeUpperInvariant() == "FIRST ISOLATE FOUND")
                                            {
                                                s_analysisClusterDetectionOptions.StartDateType = 0;
                                            }
                                            else if (TheOption.NullSafeUpperInvariant().StartsWith("TODAY"))
                                            {
                                                if (TheOption.NullSafeUpperInvariant() == "TODAY")
                                                {
                                                    s_analysisClusterDetectionOptions.StartDateType = 1;
                                                    s_analysisClusterDetectionOptions.StartDate = Globals.s_clusterRunAsOfDate.Date;
                                                }
                                                else if (int.TryParse(TheOption.NullSafeUpperInvariant().Replace("TODAY", string.Empty), out int startDayOffset) && startDayOffset < 0)
                                                {
                                                    s_analysisClusterDetectionOptions.StartDateType = 1;
                                                    s_analysisClusterDetectionOptions.StartDate = Globals.s_clusterRunAsOfDate.AddDays(startDayOffset).Date;
                                                }
                                                else
                                                {
                                                    s_analysisClusterDetectionOptions.StartDateType = 0;
                                                }
                                            }
                                            else if (Information.IsDate(TheOption))
                                            {
                                                s_analysisClusterDetectionOptions.StartDateType = 1;
                                                s_analysisClusterDetectionOptions.StartDate = Conversions.ToDate(TheOption);
                                            }
                                            else
                                            {
                                                s_analysisClusterDetectionOptions.StartDateType = 0;
                                            }
                                            break;
                                        case "END DATE":
                                            // End dates follow the same rules as start dates, with
                                            // "Last isolate found" as type 0.
                                            if (TheOption.NullSafeUpperInvariant() == "LAST ISOLATE FOUND")
                                            {
                                                s_analysisClusterDetectionOptions.EndDateType = 0;
                                            }
                                            else if (TheOption.NullSafeUpperInvariant().StartsWith("TODAY"))
                                            {
                                                if (TheOption.NullSafeUpperInvariant() == "TODAY")
                                                {
                                                    s_analysisClusterDetectionOptions.EndDateType = 1;
                                                    s_analysisClusterDetectionOptions.EndDate = Globals.s_clusterRunAsOfDate.Date;
                                                }
                                                else if (int.TryParse(TheOption.NullSafeUpperInvariant().Replace("TODAY", string.Empty), out int endDayOffset) && endDayOffset < 0)
                                                {
                                                    s_analysisClusterDetectionOptions.EndDateType = 1;
                                                    s_analysisClusterDetectionOptions.EndDate = Globals.s_clusterRunAsOfDate.AddDays(endDayOffset).Date;
                                                }
                                                else
                                                {
                                                    s_analysisClusterDetectionOptions.EndDateType = 0;
                                                }
                                            }
                                            else if (Information.IsDate(TheOption))
                                            {
                                                s_analysisClusterDetectionOptions.EndDateType = 1;
                                                s_analysisClusterDetectionOptions.EndDate = Conversions.ToDate(TheOption);
                                            }
                                            else
                                            {
                                                s_analysisClusterDetectionOptions.EndDateType = 0;
                                            }
                                            break;
                                        case "BASELINE DAYS":
                                            // Only a positive whole number replaces the baseline.
                                            // Anything else keeps the previous value.
                                            if (int.TryParse(TheOption, out int baselineDays) && baselineDays > 0)
                                            {
                                                s_analysisClusterDetectionOptions.NumberOfBaselineDays = baselineDays;
                                            }
                                            break;
                                        case "ALERT FORMAT":
                                            // The two named forms are compared case-sensitively.
                                            // Anything else is a comma list that is matched
                                            // exactly, with no trimming, so "Summary, Isolates"
                                            // does not match "Isolates".
                                            if (TheOption == "Daily signals")
                                            {
                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals = true;
                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary = false;
                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates = false;
                                            }
                                            else if (TheOption == "Consolidated signals")
                                            {
                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals = false;
                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary = true;
                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates = false;
                                            }
                                            else
                                            {
                                                // The split keeps spaces around each part, and the
                                                // names below are compared case-sensitively.
                                                List<string> macroOptions = TheOption.Split(',').ToList();

                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals = macroOptions.Contains("DailySignals");
                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary = macroOptions.Contains("Summary");
                                                Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates = macroOptions.Contains("Isolates");
                                            }
                                            break;
                                        case "ALERT TABLES AND GRAPHS":

                                            // The order is details tables, details graphs, summary
                                            // tables, summary graphs. Any value that is not a
                                            // valid bool keeps that setting as it was.
                                            List<string> tablesAndGraphs = TheOption.Split(',').ToList();

                                            if (tablesAndGraphs.Count != 4)
                                            {
                                                break; // Exactly four values are expected
                                            }

                                            // bool.TryParse accepts "true" and "false" in any
                                            // casing with surrounding spaces. For example, "True,
                                            // False, True, True" sets all four flags.
                                            if (bool.TryParse(tablesAndGraphs[0], out bool showDetailsTables))
                                            {
                                                Globals.Analysis.ClusterAlertsDetailsShowTables = showDetailsTables;
                                            }

                                            if (bool.TryParse(tablesAndGraphs[1], out bool showDetailsGraphs))
                                            {
                                                Globals.Analysis.ClusterAlertsDetailsShowGraphs = showDetailsGraphs;
                                            }

                                            if (bool.TryParse(tablesAndGraphs[2], out bool showSummaryTables))
                                            {
                                                Globals.Analysis.ClusterAlertsSummaryShowTables = showSummaryTables;
                                            }

                                            if (bool.TryParse(tablesAndGraphs[3], out bool showSummaryGraphs))
                                            {
                                                Globals.Analysis.ClusterAlertsSummaryShowGraphs = showSummaryGraphs;
                                            }

                                            break;

                                        case "RENAMED UNITS FILE":
                                            // A units file that is missing is ignored, and the
                                            // previous setting is kept.
                                            if (string.IsNullOrEmpty(TheOption) || !File.Exists(TheOption)) break;
                                            // The path is stored as written, without stripping
                                            // quotes.
                                            s_analysisClusterDetectionOptions.RenamedUnitsFile = TheOption;
                                            break;

                                        default:
                                            // Options that are not named above apply only when the
                                            // line's format is SaTScan.
                                            if ((strClusterAlertsFormat.NullSafeUpperInvariant() ?? string.Empty) != (DataFileFormats.SaTScan ?? string.Empty)) break;

                                            switch (strClusterAlertsOption.NullSafeUpperInvariant())
                                            {
                                                case "MAXTEMPORALSIZE":
                                                    // For example, "50" gives 50.
                                                    s_analysisClusterDetectionOptions.MaxClusterLength = (int)Math.Round(Conversion.Val(TheOption));
                                                    // 0, which includes text that is not a number,
                                                    // becomes 100.
                                                    if (s_analysisClusterDetectionOptions.MaxClusterLength == 0) s_analysisClusterDetectionOptions.MaxClusterLength = 100;
                                                    break;
                                                case "PVALUETHRESHOLD":
                                                    // For example, "0.01" is kept and "5" becomes 0.05.
                                                    s_analysisClusterDetectionOptions.ThresholdPvalue = (float)Conversion.Val(TheOption);
                                                    // Values outside (0, 1] become 0.05.
                                                    if (s_analysisClusterDetectionOptions.ThresholdPvalue > 1f || s_analysisClusterDetectionOptions.ThresholdPvalue <= 0f) s_analysisClusterDetectionOptions.ThresholdPvalue = 0.05f;
                                                    break;
                                                case "RECURRENCEINTERVALTHRESHOLD":
                                                    // For example, "0" or text with no number becomes
                                                    // 365.
                                                    s_analysisClusterDetectionOptions.ThresholdRecurrenceInterval = Conversion.Val(TheOption);
                                                    if (s_analysisClusterDetectionOptions.ThresholdRecurrenceInterval <= 0d) s_analysisClusterDetectionOptions.ThresholdRecurrenceInterval = 365d;
                                                    break;
                                                case "MONTECARLOSIMULATIONS":
                                                    s_analysisClusterDetectionOptions.NumMonteCarloSimulations = (int)Math.Round(Conversion.Val(TheOption));
                                                    // Only 999, 9999 and 99999 are accepted. Any other
                                                    // value becomes 9999.
                                                    switch (s_analysisClusterDetectionOptions.NumMonteCarloSimulations)
                                                    {
                                                        case 999:
                                                        case 9999:
                                                        case 99999:
                                                            break;
                                                        default:
                                                            s_analysisClusterDetectionOptions.NumMonteCarloSimulations = 9999;
                                                            break;
                                                    }
                                                    break;
                                                case "MINIMUMNUMBEROFCASES":
                                                    // The value is raised to at least 2 before rounding.
                                                    // For example, "1" gives 2 and "5" gives 5.
                                                    s_analysisClusterDetectionOptions.MinimumNumberOfCases =
                                                                (int)Math.Round(Math.Max(Conversion.Val(TheOption), 2));
                                                    break;
                                                case "SPACENEIGHBORDISTANCE":
                                                    // For example, "0" becomes 2.
                                                    s_analysisClusterDetectionOptions.SpaceNeighborDistance = (int)Math.Round(Conversion.Val(TheOption));
                                                    if (s_analysisClusterDetectionOptions.SpaceNeighborDistance <= 0) s_analysisClusterDetectionOptions.SpaceNeighborDistance = 2;
                                                    break;
                                                case "ADDITIONALINFORMATION":
                                                    switch (TheOption.NullSafeUpperInvariant())
                                                    {
                                                        // "NONE" leaves every geo setting unchanged.
                                                        case "NONE":
                                                            break;
                                                        case "LATITUDE+LONGITUDE":
                                                            s_analysisClusterDetectionOptions.GeoFileType = 1;
                                                            // The file is named in the parentheses. Without a
                                                            // file name, geographic input is turned off.
                                                            modDatabaseTools.ExtractFileNamePath(s_macroParenthesesText, ref s_macroMultiFilePath, ref s_macroMultiFileName, Globals.ApplicationPath);
                                                            if (string.IsNullOrEmpty(s_macroMultiFileName))
                                                            {
                                                                s_analysisClusterDetectionOptions.GeoFileType = 0;
                                                            }
                                                            else
                                                            {
                                                                s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFilePath = s_macroMultiFilePath;
                                                                s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFileName = s_macroMultiFileName;
                                                            }
                                                            break;
                                                        case "META-GROUPS":
                                                            s_analysisClusterDetectionOptions.GeoFileType = 2;
                                                            int geoFileCount = 0;
                                                            // The parentheses are split on commas into TempAry
                                                            // from index 1.
                                                            TorroTec.Misc.ParseDelimitedLine(s_macroParenthesesText, ",", true, ref geoFileCount, ref TempAry, 0, true);
                                                            // Two entries are needed: the neighbours file, then
                                                            // the meta-locations file. "AUTOMATIC" for either
                                                            // clears its file.
                                                            if ((Information.UBound(TempAry, 1) >= 2))
                                                            {
                                                                // Entry 1 is the neighbours file and entry 2 is the
                                                                // meta-locations file.
                                                                for (int digit = 1; digit <= 2; digit++)
                                                                {
                                                                    modDatabaseTools.ExtractFileNamePath(TempAry[digit], ref s_macroMultiFilePath, ref s_macroMultiFileName, Globals.ApplicationPath);
                                                                    switch (digit)
                                                                    {
                                                                        case 1:
                                                                            if (s_macroMultiFileName.NullSafeUpperInvariant() == "AUTOMATIC")
                                                                            {
                                                                                s_analysisClusterDetectionOptions.GeoFileNeighborsType = 0;
                                                                                s_analysisClusterDetectionOptions.GeoFileNeighborsFilePath = string.Empty;
                                                                                s_analysisClusterDetectionOptions.GeoFileNeighborsFileName = string.Empty;
                                                                            }
                                                                            else
                                                                            {
                                                                                s_analysisClusterDetectionOptions.GeoFileNeighborsType = 1;
                                                                                s_analysisClusterDetectionOptions.GeoFileNeighborsFilePath = s_macroMultiFilePath;
                                                                                s_analysisClusterDetectionOptions.GeoFileNeighborsFileName = s_macroMultiFileName;
                                                                            }
                                                                            break;

                                                                        case 2:
                                                                            if (s_macroMultiFileName.NullSafeUpperInvariant() == "AUTOMATIC")
                                                                            {
                                                                                s_analysisClusterDetectionOptions.GeoFileMetaLocationsType = 0;
                                                                                s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath = string.Empty;
                                                                                s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName = string.Empty;
                                                                                // With automatic meta-locations, the geo file type
                                                                                // also goes back to 0.
                                                                                s_analysisClusterDetectionOptions.GeoFileType = 0;
                                                                            }
                                                                            else
                                                                            {
                                                                                s_analysisClusterDetectionOptions.GeoFileMetaLocationsType = 1;
                                                                                s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath = s_macroMultiFilePath;
                                                                                s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName = s_macroMultiFileName;
                                                                            }
                                                                            break;
                                                                    }
                                                                }
                                                            }
                                                            else
                                                            {
                                                                s_analysisClusterDetectionOptions.GeoFileType = 0;
                                                            }
                                                            break;
                                                    }
                                                    break;
                                                case "GEOFILE":
                                                    // TheOption is compared case-sensitively here, so
                                                    // only the upper-case spellings match.
                                                    switch (TheOption)
                                                    {
                                                        case "AUTOMATIC":
                                                            s_analysisClusterDetectionOptions.GeoFileType = 0;
                                                            break;
                                                        case "META-LOCATIONS":
                                                        case "LATITUDE/LONGITUDE":
                                                            modDatabaseTools.ExtractFileNamePath(TheOption, ref s_macroMultiFilePath, ref s_macroMultiFileName, Globals.ApplicationPath);
                                                            // Reset before the check so that a value from an
                                                            // earlier line cannot leak into this decision.
                                                            IfIgnore = false;
                                                            modDatabaseTools.FileExists(s_macroMultiFilePath, s_macroMultiFileName, false, ref IfIgnore);
                                                            if (!IfIgnore)
                                                            {
                                                                // Here meta-locations gives type 1 and
                                                                // latitude/longitude gives type 2, the opposite of
                                                                // the numbering under ADDITIONALINFORMATION.
                                                                switch (TheOption)
                                                                {
                                                                    case "META-LOCATIONS":
                                                                        s_analysisClusterDetectionOptions.GeoFileType = 1;
                                                                        s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath = s_macroMultiFilePath;
                                                                        s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName = s_macroMultiFileName;
                                                                        break;

                                                                    case "LATITUDE/LONGITUDE":
                                                                        s_analysisClusterDetectionOptions.GeoFileType = 2;
                                                                        s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFilePath = s_macroMultiFilePath;
                                                                        s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFileName = s_macroMultiFileName;
                                                                        break;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                s_analysisClusterDetectionOptions.GeoFileType = 0;
                                                                s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath = string.Empty;
                                                                s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName = string.Empty;
                                                                s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFilePath = string.Empty;
                                                                s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFileName = string.Empty;
                                                            }
                                                            break;
                                                    }
                                                    break;
                                                case "MAXSPATIALSIZEINPOPULATIONATRISK":
                                                    // decimal.TryParse follows the current culture.
                                                    decimal tmpMaxSpatialPopAtRisk = 0;
                                                    // Accepted only within (0, 100]. Otherwise the
                                                    // previous value is kept.
                                                    if ((decimal.TryParse((TheOption), out tmpMaxSpatialPopAtRisk)) && tmpMaxSpatialPopAtRisk > 0
                                                                && tmpMaxSpatialPopAtRisk <= 100)
                                                    {
                                                        s_analysisClusterDetectionOptions.MaxSpatialSizeInPopulationAtRisk = tmpMaxSpatialPopAtRisk;
                                                    }
                                                    break;
                                                case "INCLUDEPURELYTEMPORAL":
                                                    bool tmpIncludePurelyTemporal = false;
                                                    // Only text that parses as a bool replaces the
                                                    // setting.
                                                    if (bool.TryParse((TheOption), out tmpIncludePurelyTemporal))
                                                    {
                                                        s_analysisClusterDetectionOptions.IncludePurelyTemporal = tmpIncludePurelyTemporal;
                                                    }
                                                    break;
                                            }
                                            break;
                                    }
                                    break;
                                case "DHIS2":
                                    switch (strKeywordDetail)
                                    {
                                        case "PARENT ORGANISATION UID":
                                            // The UID is trimmed before it is matched against the
                                            // library's pattern.
                                            string _parOrgUnit = TheOption.Trim();
                                            // The UID must match the library's pattern. If it does
                                            // not, the value is ignored.
                                            if (TorroTec.DHIS2.Library.ValidUidRegex.IsMatch(_parOrgUnit))
                                            {
                                                s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID = _parOrgUnit;
                                            }
                                            break;
                                        case "PARENT ORGANISATION LEVEL":
                                            int _parOrgLevel = 0;
                                            // The level must be between 1 and 10.
                                            if ((int.TryParse((TheOption.Trim()), out _parOrgLevel)) &&
                                                _parOrgLevel >= 1 && _parOrgLevel <= 10)
                                            {
                                                // For example, "3" is stored, while "0" or "11"
                                                // keeps the previous level.
                                                s_analysisExportFiles.DHIS2_Options.ParentOrgUnitLevel = _parOrgLevel;
                                            }
                                            break;
                                        case "METADATA FILENAME":
                                            string _metadataFile = TheOption.Trim();
                                            // Relative names are resolved against the current
                                            // output folder.
                                            if (!Path.IsPathRooted(_metadataFile)) _metadataFile = Globals.s_applicationOutputPathCurrent + _metadataFile;
                                            if (!string.IsNullOrEmpty(_metadataFile))
                                            {
                                                s_analysisExportFiles.DHIS2_Options.MetadataFileName = _metadataFile;
                                            }
                                            break;
                                        case "OUTPUT FILENAME 1":
                                            // Each distinct output key counts once towards
                                            // NumExportFiles.
                                            export_file_string.Add(strKeywordDetail);
                                            // For example, lines for filenames 1 and 3 give 2.
                                            s_analysisExportFiles.NumExportFiles = export_file_string.Count;
                                            string _outputFile1 = TheOption.Trim();
                                            if (!Path.IsPathRooted(_outputFile1)) _outputFile1 = Globals.s_applicationOutputPathCurrent + _outputFile1;
                                            if (!string.IsNullOrEmpty(_outputFile1))
                                            {
                                                s_analysisExportFiles.DHIS2_Options.OutputFileName1 = _outputFile1;
                                            }
                                            break;
                                        case "OUTPUT FILENAME 2":
                                            export_file_string.Add(strKeywordDetail);
                                            s_analysisExportFiles.NumExportFiles = export_file_string.Count;
                                            string _outputFile2 = TheOption.Trim();
                                            if (!Path.IsPathRooted(_outputFile2)) _outputFile2 = Globals.s_applicationOutputPathCurrent + _outputFile2;
                                            if (!string.IsNullOrEmpty(_outputFile2))
                                            {
                                                s_analysisExportFiles.DHIS2_Options.OutputFileName2 = _outputFile2;
                                            }
                                            break;
                                        case "OUTPUT FILENAME 3":
                                            export_file_string.Add(strKeywordDetail);
                                            s_analysisExportFiles.NumExportFiles = export_file_string.Count;
                                            string _outputFile3 = TheOption.Trim();
                                            if (!Path.IsPathRooted(_outputFile3)) _outputFile3 = Globals.s_applicationOutputPathCurrent + _outputFile3;
                                            if (!string.IsNullOrEmpty(_outputFile3))
                                            {
                                                s_analysisExportFiles.DHIS2_Options.OutputFileName3 = _outputFile3;
                                            }
                                            break;
                                    }
                                    break;
                                case "GRAPH":
                                    switch (strKeywordDetail)
                                    {
                                        case "ROW":
                                        case "COLUMN":
                                            // Fields are separated by "|": path, title, and then
                                            // either font size, or height|width, or
                                            // font|height|width. Values that are zero or do not
                                            // parse fall back to the library defaults. More than
                                            // five fields add no graph.
                                            string[] TMP_Array_String = s_macroParenthesesText.Split('|');
                                            // Double quotes are stripped from the path field only.
                                            TMP_Array_String[0] = TMP_Array_String[0].Replace("\"", string.Empty);
                                            if (!Path.IsPathRooted(TMP_Array_String[0]))
                                            {
                                                // Relative paths are made absolute under the output
                                                // folder before "{SessionKey}" is filled in.
                                                TMP_Array_String[0] = Path.GetFullPath(Globals.s_applicationOutputPathCurrent + TMP_Array_String[0]);
                                            }
                                            TMP_Array_String[0] = TMP_Array_String[0].Replace("{SessionKey}", Globals.SessionKey);
                                            // The number of "|" fields picks which sizes are read.
                                            // Fields one and two are always the path and the
                                            // title.
                                            switch (TMP_Array_String.Length)
                                            {
                                                case 1:
                                                    // TheOption, the text before the parentheses, is
                                                    // passed along with "ROW" or "COLUMN".
                                                    Globals.Analysis.ExportedGraphs.Add(new GraphExportInfo(strKeywordDetail, TheOption, TMP_Array_String[0], string.Empty, WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, WordReportLibrary.DefaultGraphTitleFontSize));
                                                    break;
                                                case 2:
                                                    Globals.Analysis.ExportedGraphs.Add(new GraphExportInfo(strKeywordDetail, TheOption, TMP_Array_String[0], TMP_Array_String[1], WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, WordReportLibrary.DefaultGraphTitleFontSize));
                                                    break;
                                                case 3:
                                                    // For example, "(g.png|Title|14)" gives a title font
                                                    // size of 14.
                                                    float fontSize = TMP_Array_String[2].ToInvariantSingle();
                                                    if (fontSize <= 0f)
                                                    {
                                                        fontSize = WordReportLibrary.DefaultGraphTitleFontSize;
                                                    }
                                                    Globals.Analysis.ExportedGraphs.Add(new GraphExportInfo(strKeywordDetail, TheOption, TMP_Array_String[0], TMP_Array_String[1], WordReportLibrary.DefaultGraphHeight, WordReportLibrary.DefaultGraphWidth, fontSize));
                                                    break;
                                                case 4:
                                                    // For example, "(g.png|Title|300|500)" gives a
                                                    // height of 300 and a width of 500.
                                                    int height = TMP_Array_String[2].ToInvariantInt();
                                                    if (height <= 0) height = WordReportLibrary.DefaultGraphHeight;
                                                    int width = TMP_Array_String[3].ToInvariantInt();
                                                    if (width <= 0) width = WordReportLibrary.DefaultGraphWidth;
                                                    Globals.Analysis.ExportedGraphs.Add(new GraphExportInfo(strKeywordDetail, TheOption, TMP_Array_String[0], TMP_Array_String[1], height, width, WordReportLibrary.DefaultGraphTitleFontSize));
                                                    break;
                                                case 5:
                                                    // With five fields, the third is the font size, the
                                                    // fourth the height and the fifth the width.
                                                    float fontSize2 = TMP_Array_String[2].ToInvariantSingle();
                                                    if (fontSize2 <= 0f) fontSize2 = WordReportLibrary.DefaultGraphTitleFontSize;
                                                    int height2 = TMP_Array_String[3].ToInvariantInt();
                                                    if (height2 <= 0) height2 = WordReportLibrary.DefaultGraphHeight;
                                                    int width2 = TMP_Array_String[4].ToInvariantInt();
                                                    if (width2 <= 0) width2 = WordReportLibrary.DefaultGraphWidth;
                                                    Globals.Analysis.ExportedGraphs.Add(new GraphExportInfo(strKeywordDetail, TheOption, TMP_Array_String[0], TMP_Array_String[1], height2, width2, fontSize2));
                                                    break;
                                            }
                                            break;
                                        case "RESET":
                                            // "Graph: Reset" clears the graphs collected so far,
                                            // so a later block starts with an empty list.
                                            Globals.Analysis.ExportedGraphs = new List<GraphExportInfo>();
                                            break;
                                    }
                                    break;

                                default:
                                    // A laboratory line loads a configuration only in batch mode.
                                    // Other callers keep the configuration they already have.
                                    if (macroKeyword == (CommonFields.Hidden.Laboratory ?? string.Empty))
                                    {
                                        if (TheCallingRoutine != "BATCH_MODE") break;
                                        // Quotes are stripped so that a quoted configuration path
                                        // can be used.
                                        TheOption = TheOption.Replace("\"", "");
                                        // TempStr starts with the current configuration file name
                                        // and is passed by ref, so ExtractFileNamePath can replace
                                        // it.
                                        string TempStr = Globals.Laboratory.ConfigurationFile;
                                        // The config path global is updated in place, so later
                                        // lookups use the folder named in the script.
                                        modDatabaseTools.ExtractFileNamePath(TheOption, ref Globals.s_applicationConfigPath, ref TempStr, Globals.s_applicationConfigPath);
                                        Globals.Laboratory.ConfigurationFile = TempStr;

                                        bool configFileIgnore = false;
                                        // The configuration is read only when a file name was
                                        // given and the file exists in the updated configuration
                                        // folder.
                                        if (!string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile) && modDatabaseTools.FileExists(Globals.s_applicationConfigPath, Globals.Laboratory.ConfigurationFile, false, ref configFileIgnore))
                                        {
                                            modConfigurationRoutines.ReadConfigurationFile(false, false);
                                            // A laboratory that uses dynamic breakpoints passes on
                                            // a clone of its engine configuration, so changes to
                                            // the analysis copy stay out of the laboratory's own.
                                            if (Globals.Laboratory.UseDynamicBreakpoints)
                                            {
                                                s_analysisOptions.UseDynamicBreakpoints = true;
                                                s_analysisOptions.AMR_EngineConfig = Globals.Laboratory.AMR_EngineConfig.Clone();
                                            }
                                        }
                                    }
                                    break;
                            }
                        }

                        // If flag set from the Back button
                        if (Globals.CancelAnalysis) break;

                        // If we are reading file names only for the Quick Analysis
                        if (IfStopReadingMacro) break;
                    }
                }

                // A run at the end of the file covers any settings after the last "Begin
                // analysis". IfEndMacro, set by RunMacro, skips it.
                if (TheCallingRoutine != "DATA_ANALYSIS" && !ReadMacroNameOnly && !Globals.CancelAnalysis && !IfEndMacro)
                {
                    // Only the study type set last in the script decides which routine runs here.
                    if (Globals.Analysis.Study == AnalysisStudyTypes.SynchronizeClusters)
                    {
                        modAnalysisRoutines.SynchronizeClustersAnalysisRoutines.SynchronizeClusters();
                    }
                    else
                    {
                        // TheOption here still holds the option of the last line that was parsed.
                        RunMacro(TheCallingRoutine, ref IfInitializeCheckSameDataset, ref IfKeepAnalysisTempFile, TheMacroFileName, TheMacroFilePath, TheOutputFileInfo, TheQuickAnalysisDateCriteria, TheQuickAnalysisFiles, TheQuickAnalysisOutputChoice, ref IfEndMacro, TheOption, ref IfFilterExcluded, ref IfDrugsExcluded, ref IfFilesExcluded, ref IfAntibiotics, ref if_macroOrganism, ref IfPhenotypeAntibiotics);
                    }
                }

                // Cleared so that the macro name does not stay on later analyses that are not
                // script-driven.
                Globals.Analysis.MacroName = string.Empty;

                // The result is true whenever the script existed, including runs that were
                // cancelled.
                return true;
            }
        }
    }
}
