/*
 * Writes one section of a macro or expert-rule text file from the program's global analysis state,
 * as "Label = value" lines on a stream that the caller supplies. A defaults set is built first
 * with InitializeAnalysisParameters, and most option lines are written only after a comparison
 * against it. The Study line and its Rows and Columns suffix are built from the lab field table,
 * the drug table and scratch strings that are shared across blocks, so the order of the blocks
 * matters. Organisms, criteria, single parameters and user rule lists are handed to the sibling
 * SaveMacroExpertRule helpers and to SaveExpertRules.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO;
using CALNEVIO.Support;
using TorroTec.AntibioticInterpretation;
using TorroTec.AntibioticInterpretation.Tasks;
using TorroTec.Utility;
using CALNEVIO.Dialogs;
using CALNEVIO.Properties;
using CALNEVIO.Resources;
using CALNEVIO.Support;
using TorroTec;
using TorroTec.Properties;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        internal partial class ExpertRules
        {
            /// <summary>
            /// Writes one section of a macro or expert-rule file, chosen by TheSaveType. "MACROS"
            /// writes the analysis setup, selected part by part in TheMacroSaveSelections. The
            /// three rule types write a bracketed header and then their rules. Any other value
            /// writes nothing. Most options are written only when they differ from the values set
            /// by InitializeAnalysisParameters, so a reloaded file keeps just the changes.
            /// </summary>
            public static void SaveMacroExpertRulesParameters(ref string TheSaveType,
                System.IO.StreamWriter outputStream,
                ref string TheMacroName,
                ref MacroSaveSelections TheMacroSaveSelections,
                ref ExpertRule[] TheExpertRules)
            {
                // MacroText is a scratch string reused for the study description, the table and
                // graph suffix, the BacTrack labels and the output file names. Each block assigns
                // it again before reading it.
                string MacroText = string.Empty;
                var ExpertRuleColumnDefaults = default(ExpertRule);
                ExpertRuleColumnDefaults.Initialize();
                // OrCriteria has two jobs. In the cluster block it flags whether the geography
                // line must be written. In the Isolates block it then carries the analysis OR
                // setting that is passed to the criteria writer. ExcludeQC and ExcludeScreening
                // are set only in the Isolates block.
                bool OrCriteria;
                bool ExcludeQC;
                bool ExcludeScreening;

                // These five default structures are filled by InitializeAnalysisParameters and are
                // only read after that, as the baseline that each current setting is compared
                // against before its line is written.
                var AnalysisDefaults = default(Analysis);
                var AnalysisOptionsDefaults = default(AnalysisOptions);
                var AnalysisAlertsDefaults = default(AnalysisAlerts);
                var AnalysisExportFilesDefaults = default(AnalysisExportFiles);
                var AnalysisClusterDetectionOptionsDefaults = default(ClusterAlertOptions);
                // These text fragments live for the whole method. Some are filled in one block and
                // read in a later one, and a switch with no matching case keeps the previous
                // value. RunOptionText, for example, is used first for the test method priority
                // and later for the one-per-patient method.
                string AntibioticOptionText = string.Empty;
                string DuplicateOptionText = string.Empty;
                string RunOptionText = string.Empty;
                string TableString = string.Empty;
                // StartDate and EndDate stay empty when the cluster date type matches neither
                // listed case. The date line is then written with nothing after the equals sign.
                string StartDate = string.Empty;
                string EndDate = string.Empty;
                string ClusterOptionText = string.Empty;
                // sorIndex is the shared 1-based counter for every array walk below. Each loop
                // starts it at 1 again, so no value carries from one loop into the next. The
                // defaults call right after this builds the baseline before any branch reads it.
                int sorIndex;

                // Save default values for comparison with current
                modAnalysisRoutines.InitializeAnalysisParameters(ref AnalysisDefaults, ref AnalysisOptionsDefaults, ref AnalysisAlertsDefaults, ref AnalysisExportFilesDefaults, ref AnalysisClusterDetectionOptionsDefaults);

                // If creating macro, save it's application directory
                if (Operators.CompareString(TheSaveType, "MACROS", false) == 0)
                {
                    // TheSaveType is matched with Operators.CompareString in binary mode, so the
                    // match is case-sensitive. A lower-case "macros" matches none of the four
                    // branches and writes nothing. The macro name comes first. When selected, the
                    // laboratory line follows, with the config folder prefixed only when it
                    // differs from the application folder. A config folder equal to the
                    // application path gives just the file name.
                    SaveMacroExpertRuleParameter(outputStream, "Macro Name", TheMacroName, "");
                    // Save values that are not usually changed with an analysis (system settings)
                    if (TheMacroSaveSelections.Laboratory)
                        SaveMacroExpertRuleParameter(
                            outputStream, 
                            "Laboratory", 
                            Conversions.ToString(Operators.ConcatenateObject(
                                Interaction.IIf((Globals.s_applicationConfigPath ?? "") != (Globals.ApplicationPath ?? ""), Globals.s_applicationConfigPath, ""),
                                Globals.Laboratory.ConfigurationFile)), 
                                "");

                    // One flag covers the Study line, all option groups, the BacTrack,
                    // one-per-patient and cluster settings. The Study line is skipped when Study
                    // is 0 or lower, but the option lines after it are still written.
                    if (TheMacroSaveSelections.AnalysisType)
                    {
                        // Main parameters save here
                        if (Globals.Analysis.Study > 0)
                        {

                            // _withB6 is taken from Globals.Analysis for the Study line, while
                            // some checks below read Globals.Analysis directly. Nothing in this
                            // method assigns to either, so both give the same current settings.
                            Analysis _withB6 = Globals.Analysis;
                            // Save Analysis type
                            MacroText = GetAnalysisDescription(false);
                            // Parentheses are removed from the description so that they cannot be
                            // confused with the option list in parentheses that follows on the
                            // same line.
                            MacroText = MacroText.Replace("(", string.Empty).Replace(")", string.Empty);
                            // The Study line is started with Write, not WriteLine. Each study case
                            // below either appends its own suffix and ends the line, or just ends
                            // it, so the next option starts on a new line.
                            outputStream.Write("Study = " + MacroText);

                            // TableString is cleared because every study builds its row text by
                            // appending to it. The cluster alert rows in particular add "+" pieces
                            // onto whatever TableString already holds.
                            TableString = string.Empty;
                            // Each study type finishes its own Study line. Some add a Rows/Columns
                            // suffix and others end the line bare.
                            switch (_withB6.Study)
                            {
                                // These four study types share the Study Antibiotics line that
                                // follows the inner switch. MultiFileRisAndDistributions has no
                                // inner case, so for it the Study line gets no suffix and is ended
                                // by the WriteLine before the antibiotics line.
                                case AnalysisStudyTypes.RIS:
                                case AnalysisStudyTypes.SusceptibilitySummary:
                                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                    {
                                        // The inner switch reads Globals.Analysis.Study, which
                                        // holds the same value as the outer switch, and picks the
                                        // Rows and Columns text for each table-based study.
                                        switch (Globals.Analysis.Study)
                                        {
                                            case AnalysisStudyTypes.RIS:
                                                {
                                                    // For %RIS the table and graph text is written
                                                    // straight after the description, before the Rows
                                                    // part. This is the reverse of the single-file
                                                    // summary below, which appends it after the closing
                                                    // parenthesis.
                                                    MacroText = GetTablesAndGraphsMacroTest(_withB6.RisShowTables, _withB6.RisShowGraphs);
                                                    outputStream.Write(MacroText);
                                                    // Up to three row variables are chained with plus
                                                    // signs. Each one is an index into s_labDataFields,
                                                    // and a date field gets " by " and its time interval
                                                    // added. A date field first and a text field second
                                                    // give "datefield by interval+textfield".
                                                    if (_withB6.RisRowVariable1 > 0)
                                                    {
                                                        TableString = Globals.s_labDataFields[_withB6.RisRowVariable1].dbName;
                                                        if (Operators.CompareString(Globals.s_labDataFields[_withB6.RisRowVariable1].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                            TableString = TableString + " by " + GetTimeIntervalText(_withB6.RisRowTimeInterval1);
                                                        // The second level is read only when the first is
                                                        // set, and the third only when the second is set. A
                                                        // third variable is therefore ignored while the
                                                        // second is 0.
                                                        if (_withB6.RisRowVariable2 > 0)
                                                        {
                                                            TableString = TableString + "+" + Globals.s_labDataFields[_withB6.RisRowVariable2].dbName;
                                                            if (Operators.CompareString(Globals.s_labDataFields[_withB6.RisRowVariable2].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                                TableString = TableString + " by " + GetTimeIntervalText(_withB6.RisRowTimeInterval2);
                                                            if (_withB6.RisRowVariable3 > 0)
                                                            {
                                                                TableString = TableString + "+" + Globals.s_labDataFields[_withB6.RisRowVariable3].dbName;
                                                                if (Operators.CompareString(Globals.s_labDataFields[_withB6.RisRowVariable3].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                                    TableString = TableString + " by " + GetTimeIntervalText(_withB6.RisRowTimeInterval3);
                                                            }
                                                        }

                                                    }

                                                    // DuplicateOptionText is still empty at this point,
                                                    // because it is only filled further down in the
                                                    // options section. The Rows text therefore never
                                                    // carries a duplicate suffix here.
                                                    if (Globals.Analysis.RisRowVariable1 > 0)
                                                        outputStream.WriteLine(" (Rows = " + TableString + DuplicateOptionText + ")");
                                                    // When no row variable is set, the Study line stays
                                                    // open here and the WriteLine after the inner switch
                                                    // ends it. When Rows was written with WriteLine,
                                                    // that later WriteLine adds an empty line before the
                                                    // antibiotics line.
                                                    break;
                                                }

                                            case AnalysisStudyTypes.SusceptibilitySummary:
                                            case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                                {
                                                    // Results2 collects the column measures in list
                                                    // order. A "+" goes in front of every item except
                                                    // the first, so Susceptible followed by Resistant
                                                    // gives "%Susceptible+%Resistant". A summary type
                                                    // with no case below adds only the separator.
                                                    var Results2 = "";
                                                    // Save variables [rows]
                                                    foreach (TorroTec.SusceptibilitySummaryTypes summaryType in Globals.Analysis.RisSummaryColumnVariables)
                                                    {
                                                        if (!string.IsNullOrEmpty(Results2))
                                                            Results2 += "+";
                                                        switch (summaryType)
                                                        {
                                                            case TorroTec.SusceptibilitySummaryTypes.Susceptible:
                                                                {
                                                                    Results2 += "%Susceptible";
                                                                    break;
                                                                }
                                                            case TorroTec.SusceptibilitySummaryTypes.Resistant:
                                                                {
                                                                    Results2 += "%Resistant";
                                                                    break;
                                                                }
                                                            case TorroTec.SusceptibilitySummaryTypes.NonSusceptible:
                                                                {
                                                                    Results2 += "%Non-Susceptible";
                                                                    break;
                                                                }
                                                            case TorroTec.SusceptibilitySummaryTypes.NonResistant:
                                                                {
                                                                    Results2 += "%Non-Resistant";
                                                                    break;
                                                                }
                                                            case TorroTec.SusceptibilitySummaryTypes.Intermediate:
                                                                {
                                                                    Results2 += "%Intermediate";
                                                                    break;
                                                                }
                                                            case TorroTec.SusceptibilitySummaryTypes.SusceptibleDoseDependent:
                                                                {
                                                                    Results2 += "%Susceptible-Dose-Dependent";
                                                                    break;
                                                                }
                                                            case TorroTec.SusceptibilitySummaryTypes.WildType:
                                                                {
                                                                    Results2 += "%Wild-Type";
                                                                    break;
                                                                }

                                                            case TorroTec.SusceptibilitySummaryTypes.NonWildType:
                                                                {
                                                                    Results2 += "%Non-Wild-Type";
                                                                    break;
                                                                }
                                                        }
                                                    }

                                                    // Only the single-file summary builds row text. The
                                                    // multi-file variant goes straight to its fixed
                                                    // Filename rows.
                                                    switch (Globals.Analysis.Study)
                                                    {
                                                        case AnalysisStudyTypes.SusceptibilitySummary:
                                                            {
                                                                MacroText = GetTablesAndGraphsMacroTest(_withB6.RisSummaryShowTables, _withB6.RisSummaryShowGraphs);

                                                                // Row variable 1 is used here as a field index
                                                                // without checking that it is positive, unlike the
                                                                // %RIS branch. Rows 2 and 3 follow the usual chain,
                                                                // and each level depends on the one before it.
                                                                TableString = Globals.s_labDataFields[_withB6.RisSummaryRowVariable1].dbName;
                                                                if (Operators.CompareString(Globals.s_labDataFields[_withB6.RisSummaryRowVariable1].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                                    TableString = TableString + " by " + GetTimeIntervalText(_withB6.RisSummaryRowTimeInterval1);

                                                                if (_withB6.RisSummaryRowVariable2 > 0)
                                                                {
                                                                    TableString = TableString + "+" + Globals.s_labDataFields[_withB6.RisSummaryRowVariable2].dbName;
                                                                    if (Operators.CompareString(Globals.s_labDataFields[_withB6.RisSummaryRowVariable2].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                                        TableString = TableString + " by " + GetTimeIntervalText(_withB6.RisSummaryRowTimeInterval2);
                                                                    if (_withB6.RisSummaryRowVariable3 > 0)
                                                                    {
                                                                        TableString = TableString + "+" + Globals.s_labDataFields[_withB6.RisSummaryRowVariable3].dbName;
                                                                        if (Operators.CompareString(Globals.s_labDataFields[_withB6.RisSummaryRowVariable3].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                                            TableString = TableString + " by " + GetTimeIntervalText(_withB6.RisSummaryRowTimeInterval3);
                                                                    }
                                                                }

                                                                // For a single file, the table and graph text comes
                                                                // after the Rows and Columns part. The multi-file
                                                                // case has no row variable, so it uses Filename in
                                                                // its place.
                                                                outputStream.Write(" (Rows = " + TableString + ", Columns = " + Results2 + ")" + MacroText);
                                                                break;
                                                            }

                                                        case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                                            {
                                                                // The multi-file summary writes no table and graph
                                                                // text, and its rows are always the literal word
                                                                // Filename, followed by the same column measures as
                                                                // the single-file case.
                                                                outputStream.Write(" (Rows = Filename" + ", Columns = " + Results2 + ")");
                                                                break;
                                                            }
                                                    }

                                                    break;
                                                }

                                        }

                                        // Save antibiotics [Study Antibiotics and Histogram antibiotics]
                                        outputStream.WriteLine();
                                        outputStream.Write("Study Antibiotics = ");
                                        // HistogramAntibiotics is 1-based. An upper bound of 0
                                        // means no antibiotics were picked, which is saved as
                                        // "All", the same as the AllAntibiotics flag.
                                        if (_withB6.AllAntibiotics || Information.UBound(_withB6.HistogramAntibiotics, 1) == 0)
                                            outputStream.Write("All");
                                        else
                                        {
                                            // The upper bound is read once for the loop limit and
                                            // again on every pass, to decide whether a separator
                                            // follows the current code.
                                            int loopTo12 = Information.UBound(_withB6.HistogramAntibiotics, 1);
                                            for (sorIndex = 1; sorIndex <= loopTo12; sorIndex++)
                                            {
                                                // Each entry in HistogramAntibiotics is an index
                                                // into s_labDrugs. The saved text is that drug's
                                                // DrugCodeComplete, not the index number.
                                                outputStream.Write(Globals.s_labDrugs[_withB6.HistogramAntibiotics[sorIndex]].DrugCodeComplete);
                                                // A comma goes after every code except the last. For
                                                // example, three antibiotics give "A, B, C".
                                                if (sorIndex != Information.UBound(_withB6.HistogramAntibiotics, 1))
                                                    outputStream.Write(", ");
                                            }
                                        }

                                        // This ends the antibiotics line, which was built only
                                        // with Write calls. The break then leaves the Study line
                                        // block for these four study types.
                                        outputStream.WriteLine();
                                        break;
                                    }

                                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                                    {
                                        // The X and Y antibiotic numbers index s_labDrugs, and
                                        // their full codes are written as a suffix that also ends
                                        // the Study line, for example " (X = code1, Y = code2)".
                                        outputStream.WriteLine(" (X = " + Globals.s_labDrugs[_withB6.XAxisAntibioticNum].DrugCodeComplete + ", Y = " + Globals.s_labDrugs[_withB6.YAxisAntibioticNum].DrugCodeComplete + ")");
                                        break;
                                    }

                                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                                    {
                                        // The scatterplot for different test methods writes
                                        // exactly the same X and Y suffix as the same-method case.
                                        // Only the study description before it differs.
                                        outputStream.WriteLine(" (X = " + Globals.s_labDrugs[_withB6.XAxisAntibioticNum].DrugCodeComplete + ", Y = " + Globals.s_labDrugs[_withB6.YAxisAntibioticNum].DrugCodeComplete + ")");
                                        break;
                                    }


                                // Resistance Profile analysis
                                case AnalysisStudyTypes.ResistanceProfiles:
                                    {
                                        // The Rows and Columns part is written only for summary
                                        // output. A listing-only analysis writes just the end of
                                        // the line.
                                        if (_withB6.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.Summary | _withB6.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.ListingAndSummary)
                                        {
                                            // ProfileSummaryRowVariable1 holds a
                                            // ResistanceProfileByOptions code, not a field index,
                                            // so it is mapped to fixed upper-case labels. A code
                                            // outside the six cases leaves TableString empty, and
                                            // the Rows text then starts with whatever row 2 adds.
                                            switch (_withB6.ProfileSummaryRowVariable1)
                                            {
                                                case (int)ResistanceProfileByOptions.Profile:
                                                    {
                                                        TableString = "RESISTANCE PROFILE";
                                                        break;
                                                    }
                                                case (int)ResistanceProfileByOptions.Classes:
                                                    {
                                                        TableString = "RESISTANCE CLASSES";
                                                        break;
                                                    }

                                                case (int)ResistanceProfileByOptions.NumberOfAntibiotics:
                                                    {
                                                        TableString = "NUMBER OF ANTIBIOTICS";
                                                        break;
                                                    }

                                                case (int)ResistanceProfileByOptions.NumberOfClasses:
                                                    {
                                                        TableString = "NUMBER OF CLASSES";
                                                        break;
                                                    }

                                                case (int)ResistanceProfileByOptions.GreaterThanOrEqualToNumberOfAntibiotics:
                                                    {
                                                        TableString = ">=NUMBER OF ANTIBIOTICS";
                                                        break;
                                                    }

                                                case (int)ResistanceProfileByOptions.GreaterThanOrEqualToNumberOfClasses:
                                                    {
                                                        TableString = ">=NUMBER OF CLASSES";
                                                        break;
                                                    }
                                            }

                                            // Only rows 2 and 3 of a profile summary are lab
                                            // fields. They are chained with "+" and a date
                                            // interval in the same way as for the other studies.
                                            if (_withB6.ProfileSummaryRowVariable2 > 0)
                                            {
                                                TableString = TableString + "+" + Globals.s_labDataFields[_withB6.ProfileSummaryRowVariable2].dbName;
                                                if (Operators.CompareString(Globals.s_labDataFields[_withB6.ProfileSummaryRowVariable2].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                    TableString = TableString + " by " + GetTimeIntervalText(_withB6.ProfileSummaryRowTimeInterval2);
                                                if (_withB6.ProfileSummaryRowVariable3 > 0)
                                                {
                                                    TableString = TableString + "+" + Globals.s_labDataFields[_withB6.ProfileSummaryRowVariable3].dbName;
                                                    if (Operators.CompareString(Globals.s_labDataFields[_withB6.ProfileSummaryRowVariable3].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                        TableString = TableString + " by " + GetTimeIntervalText(_withB6.ProfileSummaryRowTimeInterval3);
                                                }
                                            }

                                            // Table and graph selections
                                            outputStream.Write(" (Rows = " + TableString + ", ");
                                            // The column is always a field with its time interval.
                                            // After it come the table and graph text and then the
                                            // cluster marker. For example: " (Rows = RESISTANCE
                                            // PROFILE, Columns = field by interval)" followed by
                                            // those suffixes.
                                            MacroText = GetTablesAndGraphsMacroTest(_withB6.ProfileSummaryShowTables, _withB6.ProfileSummaryShowGraphs);
                                            if (_withB6.ProfileSummaryClusterDetection)
                                                ClusterOptionText = " (Cluster alerts)";
                                            else
                                                ClusterOptionText = string.Empty;
                                            outputStream.Write("Columns = " + Globals.s_labDataFields[_withB6.ProfileSummaryColumnVariable].dbName + " by " + GetTimeIntervalText(_withB6.ProfileSummaryColumnTimeInterval) + ")" + MacroText + ClusterOptionText);
                                        }

                                        // This WriteLine ends the Study line in both the summary
                                        // and listing-only cases. The profile count is then
                                        // written on its own line only when it is positive.
                                        outputStream.WriteLine();
                                        // Profile selection options
                                        if (_withB6.ProfileSelectionNumber > 0)
                                            outputStream.WriteLine("Profile antibiotics = " + _withB6.ProfileSelectionNumber);
                                        // Profile cluster detection can appear twice: once as the
                                        // marker inside the Study line and, when it differs from
                                        // the default, as its own True or False line.
                                        if (_withB6.ProfileSummaryClusterDetection != AnalysisDefaults.ProfileSummaryClusterDetection)
                                            outputStream.WriteLine("Resistance profile clusters= " + _withB6.ProfileSummaryClusterDetection);
                                        break;
                                    }

                                // Line list analysis
                                case AnalysisStudyTypes.IsolateListing:
                                case AnalysisStudyTypes.IsolateListingSummary:
                                    {
                                        // A summary layout is written when the listing has a
                                        // summary attached, or when the study is itself a listing
                                        // summary.
                                        if (_withB6.LineListingAndSummary | Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary)
                                        {
                                            // Row variable 1 of the listing summary is used as a
                                            // field index without a positive check. Rows 2 and 3
                                            // are chained only when each earlier level is set.
                                            TableString = Globals.s_labDataFields[_withB6.ListingSummaryRowVariable1].dbName;
                                            if (Operators.CompareString(Globals.s_labDataFields[_withB6.ListingSummaryRowVariable1].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                TableString = TableString + " by " + GetTimeIntervalText(_withB6.ListingSummaryRowTimeInterval1);
                                            if (_withB6.ListingSummaryRowVariable2 > 0)
                                            {
                                                TableString = TableString + "+" + Globals.s_labDataFields[_withB6.ListingSummaryRowVariable2].dbName;
                                                if (Operators.CompareString(Globals.s_labDataFields[_withB6.ListingSummaryRowVariable2].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                    TableString = TableString + " by " + GetTimeIntervalText(_withB6.ListingSummaryRowTimeInterval2);
                                                if (_withB6.ListingSummaryRowVariable3 > 0)
                                                {
                                                    TableString = TableString + "+" + Globals.s_labDataFields[_withB6.ListingSummaryRowVariable3].dbName;
                                                    if (Operators.CompareString(Globals.s_labDataFields[_withB6.ListingSummaryRowVariable3].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                        TableString = TableString + " by " + GetTimeIntervalText(_withB6.ListingSummaryRowTimeInterval3);
                                                }
                                            }

                                            outputStream.Write(" (Rows = " + TableString + ", ");
                                            // A column time interval is added only for date
                                            // columns. For a non-date column, AntibioticOptionText
                                            // keeps whatever value it already had, which is empty
                                            // unless something earlier set it.
                                            if (_withB6.ListingSummaryColumnVariable != modAnalysisRoutines.NoneOptionValue)
                                            {
                                                if (Operators.CompareString(Globals.s_labDataFields[_withB6.ListingSummaryColumnVariable].dbType, TorroTec.FieldTypes.Date_, false) == 0)
                                                    AntibioticOptionText = " by " + GetTimeIntervalText(_withB6.ListingSummaryColumnTimeInterval);
                                            }
                                            else
                                                AntibioticOptionText = string.Empty;

                                            // Table and graph selections
                                            MacroText = GetTablesAndGraphsMacroTest(_withB6.LineListingSummaryShowTables, _withB6.LineListingSummaryShowGraphs);
                                            // The listing summary uses its own table, graph and
                                            // cluster flags, which are kept apart from the profile
                                            // summary flags used above.
                                            if (_withB6.LineListingSummaryClusterDetection)
                                                ClusterOptionText = " (Cluster alerts)";
                                            else
                                                ClusterOptionText = string.Empty;

                                            // With no column variable the column text is the
                                            // literal "[None]" and no interval is added. Otherwise
                                            // the field name is followed by the interval text set
                                            // above, if any, and this WriteLine ends the Study
                                            // line.
                                            if (_withB6.ListingSummaryColumnVariable == modAnalysisRoutines.NoneOptionValue)
                                                outputStream.WriteLine("Columns = [None])" + MacroText + ClusterOptionText);
                                            else
                                                outputStream.WriteLine("Columns = " + Globals.s_labDataFields[_withB6.ListingSummaryColumnVariable].dbName + AntibioticOptionText + ")" + MacroText + ClusterOptionText);
                                        }
                                        else
                                            outputStream.WriteLine();
                                        // A plain listing without a summary ends the Study line
                                        // with no suffix.
                                        break;
                                    }

                                // BacTrack, isolate alert and dictionary comparison studies carry
                                // no suffix, so their Study line ends straight after the
                                // description.
                                case AnalysisStudyTypes.BacTrack:
                                    {
                                        outputStream.WriteLine();
                                        break;
                                    }

                                // A case with a when clause comparing to a constant matches just
                                // like a plain case label. Here it selects IsolateAlerts, and
                                // further down ClusterAlerts.
                                case var @case when @case == AnalysisStudyTypes.IsolateAlerts:
                                    {
                                        outputStream.WriteLine();
                                        break;
                                    }
                                case AnalysisStudyTypes.CompareDictionaries:
                                    {
                                        outputStream.WriteLine();
                                        break;
                                    }
                                case var case3 when case3 == AnalysisStudyTypes.ClusterAlerts:
                                    {
                                        switch (_withB6.ClusterAlertsRowVariable1)
                                        {
                                            // A row variable of -1 stands for the resistance
                                            // profile, not a data field. A value of 0 adds nothing
                                            // to the rows.
                                            case -1:
                                                {
                                                    // CommonFields.ResistanceProfiles.Profile supplies
                                                    // the text written in place of a field name when a
                                                    // cluster row stands for the resistance profile.
                                                    TableString = CommonFields.ResistanceProfiles.Profile;
                                                    break;
                                                }
                                            default:
                                                {
                                                    if (_withB6.ClusterAlertsRowVariable1 > 0)
                                                        TableString = Globals.s_labDataFields[_withB6.ClusterAlertsRowVariable1].dbName;
                                                    break;
                                                }
                                        }

                                        // Unlike the other studies, each cluster row level is
                                        // checked on its own, so later levels are still appended
                                        // while an earlier one is 0. Rows -1, 0 and 5 give
                                        // "profile+field5". With row 1 at 0 and row 2 set, the
                                        // text starts with "+".
                                        switch (_withB6.ClusterAlertsRowVariable2)
                                        {
                                            case -1:
                                                {
                                                    TableString = TableString + "+" + CommonFields.ResistanceProfiles.Profile;
                                                    break;
                                                }

                                            default:
                                                {
                                                    if (_withB6.ClusterAlertsRowVariable2 > 0)
                                                        TableString = TableString + "+" + Globals.s_labDataFields[_withB6.ClusterAlertsRowVariable2].dbName;
                                                    break;
                                                }
                                        }

                                        switch (_withB6.ClusterAlertsRowVariable3)
                                        {
                                            case -1:
                                                {
                                                    TableString = TableString + "+" + CommonFields.ResistanceProfiles.Profile;
                                                    break;
                                                }

                                            default:
                                                {
                                                    if (_withB6.ClusterAlertsRowVariable3 > 0)
                                                        TableString = TableString + "+" + Globals.s_labDataFields[_withB6.ClusterAlertsRowVariable3].dbName;
                                                    break;
                                                }
                                        }

                                        outputStream.Write(" (Rows = " + TableString + ", ");

                                        // The cluster alert column always carries a time interval,
                                        // so AntibioticOptionText is set without any check of the
                                        // column field type.
                                        AntibioticOptionText = " by " + GetTimeIntervalText(_withB6.ClusterAlertsColumnTimeInterval);

                                        // Table and graph selections
                                        MacroText = GetTablesAndGraphsMacroTest(_withB6.ClusterAlertsSummaryShowTables, _withB6.ClusterAlertsSummaryShowGraphs);
                                        // The column field name, its interval, the closing
                                        // parenthesis and the cluster table and graph text are
                                        // written in one call. The WriteLine that follows ends the
                                        // Study line.
                                        outputStream.Write("Columns = " + Globals.s_labDataFields[_withB6.ClusterAlertsColumnVariable].dbName + AntibioticOptionText + ")" + MacroText);

                                        // After the Study line ends, the cluster profile count
                                        // gets its own line, written only when the count is
                                        // positive.
                                        outputStream.WriteLine();

                                        // Profile selection options
                                        if (_withB6.ClusterAlertsProfileSelectionNumber > 0)
                                            outputStream.WriteLine("Cluster Profile antibiotics = " + _withB6.ClusterAlertsProfileSelectionNumber);

                                        break;
                                    }
                            }
                        }


                        // *** Save application options
                        AnalysisOptions _withB7 = Globals.s_analysisOptions;
                        // cat is the section prefix for each options line and is set again before
                        // each group, so every line reads "section:  label = value". For example,
                        // a non-default dynamic breakpoint setting that is on gives "Options,
                        // Overall:  Use dynamic breakpoints = True".
                        object cat = "Options, Overall";
                        // Joining a bool to a string gives "True" or "False", so these flags are
                        // saved in that form.
                        if ((_withB7.UseExpertInterpretations != AnalysisOptionsDefaults.UseExpertInterpretations))
                            outputStream.WriteLine(cat + ":  Use Expert Interpretation = " + _withB7.UseExpertInterpretations);
                        if ((_withB7.UseDynamicBreakpoints != AnalysisOptionsDefaults.UseDynamicBreakpoints))
                            outputStream.WriteLine(cat + ":  Use dynamic breakpoints = " + _withB7.UseDynamicBreakpoints);


                        // Histogram Options (and %RIS and Test Measurements)
                        cat = "Options, %RIS and Test measurements";
                        // The QC lines flag decides whether this line is written, but the saved
                        // value is the QC strain in parentheses, not the flag.
                        if (_withB7.HistogramQCLines != AnalysisOptionsDefaults.HistogramQCLines)
                            outputStream.WriteLine(cat + ":  Lines = Quality control (" + _withB7.HistogramQCStrain + ")");
                        // In the same way, the MIC panel flag decides whether the line is written,
                        // while the saved value is the panel itself.
                        if (_withB7.HistogramEnableMICPanels != AnalysisOptionsDefaults.HistogramEnableMICPanels)
                            outputStream.WriteLine(cat + ":  MIC Panel = " + _withB7.HistogramMICPanel);
                        // Most labels in this method have two spaces after the colon. The legend
                        // line has one.
                        if (_withB7.HistogramShowLegend != AnalysisOptionsDefaults.HistogramShowLegend)
                            outputStream.WriteLine(cat + ": Show legend = " + _withB7.HistogramShowLegend);
                        if (_withB7.DoNotRoundHalfDilutions != AnalysisOptionsDefaults.DoNotRoundHalfDilutions)
                            outputStream.WriteLine(cat + ":  Do not round half-dilutions = " + _withB7.DoNotRoundHalfDilutions);
                        if (_withB7.RISCounts != AnalysisOptionsDefaults.RISCounts)
                            outputStream.WriteLine(cat + ":  Number of isolates = " + _withB7.RISCounts);
                        // A priority code outside the six cases leaves RunOptionText as it is. At
                        // this point that is empty, because nothing earlier in the method assigns
                        // it.
                        if (_withB7.CombineTestMethods != AnalysisOptionsDefaults.CombineTestMethods)
                        {
                            // RunOptionText gives the priority order in which test methods are
                            // combined, and it is written beside the combine flag.
                            switch (_withB7.CombineTestMethodsPriority)
                            {
                                case (int)CombinedMethodPriorityOptions.E_MIC_DISK:
                                    {
                                        RunOptionText = "Etest > MIC > Disk";
                                        break;
                                    }
                                case (int)CombinedMethodPriorityOptions.E_DISK_MIC:
                                    {
                                        RunOptionText = "Etest > Disk > MIC";
                                        break;
                                    }
                                case (int)CombinedMethodPriorityOptions.MIC_E_DISK:
                                    {
                                        RunOptionText = "MIC > Etest > Disk";
                                        break;
                                    }
                                case (int)CombinedMethodPriorityOptions.MIC_DISK_E:
                                    {
                                        RunOptionText = "MIC > Disk > Etest";
                                        break;
                                    }
                                case (int)CombinedMethodPriorityOptions.DISK_E_MIC:
                                    {
                                        RunOptionText = "Disk > Etest > MIC";
                                        break;
                                    }
                                case (int)CombinedMethodPriorityOptions.DISK_MIC_E:
                                    {
                                        RunOptionText = "Disk > MIC > Etest";
                                        break;
                                    }
                            }

                            // For example, combining turned on with MIC first gives "Options, %RIS
                            // and Test measurements:  Combine test methods = True (MIC > Disk >
                            // Etest)".
                            outputStream.WriteLine(cat + ":  Combine test methods = " + _withB7.CombineTestMethods + " (" + RunOptionText + ")");
                        }

                        // The low disk value is written with 2 added, so the saved range is not
                        // the raw stored pair. For example, a stored low of 4 and high of 50 is
                        // written as "6-50". The reader must take 2 off again, or the range shifts
                        // on each save and reload.
                        if (_withB7.LowDiskValue != AnalysisOptionsDefaults.LowDiskValue || _withB7.HighDiskValue != AnalysisOptionsDefaults.HighDiskValue)
                            outputStream.WriteLine(cat + ":  Disk diffusion range = " + (_withB7.LowDiskValue + 2) + "-" + _withB7.HighDiskValue);
                        // The MIC range is written as stored, with both ends, whenever either end
                        // differs from its default. No offset is applied here.
                        if (_withB7.LowMicValue != AnalysisOptionsDefaults.LowMicValue || _withB7.HighMicValue != AnalysisOptionsDefaults.HighMicValue)
                            outputStream.WriteLine(cat + ":  MIC range = " + _withB7.LowMicValue + "-" + _withB7.HighMicValue);
                        // The enforce flags are not compared with the defaults. The enforce line
                        // is written whenever the flag is on and left out when it is off.
                        if (_withB7.RIS_EnableMinimumNumberOfIsolates)
                        {
                            outputStream.WriteLine(cat + ":  Enforce minimum number of isolates = " + _withB7.RIS_EnableMinimumNumberOfIsolates);
                            // The threshold here is a literal 20, not the value from
                            // AnalysisOptionsDefaults. The count is written only when the enforce
                            // flag is on and the count is not 20. If the default ever changes,
                            // this literal has to change with it.
                            if (_withB7.RIS_MinimumNumberOfIsolates != 20)
                                outputStream.WriteLine(cat + ":  Minimum number of isolates = " + _withB7.RIS_MinimumNumberOfIsolates.ToInvariant());
                        }

                        if (_withB7.RIS_EnableMinimumPercentageOfIsolates)
                        {
                            outputStream.WriteLine(cat + ":  Enforce minimum percentage of isolates = " + _withB7.RIS_EnableMinimumPercentageOfIsolates);
                            // The same literal 20 threshold applies to the percentage, and again
                            // it is written only when its enforce flag is set.
                            if (_withB7.RIS_MinimumPercentageOfIsolates != 20)
                                outputStream.WriteLine(cat + ":  Minimum percentage of isolates = " + _withB7.RIS_MinimumPercentageOfIsolates.ToInvariant());
                        }

                        // Scatterplot menu options
                        cat = "Options, Scatterplot";
                        // The scatterplot and profile lines below are each written only when their
                        // value differs from the defaults built at the start.
                        if (_withB7.ScatterPlotCounts != AnalysisOptionsDefaults.ScatterPlotCounts)
                            outputStream.WriteLine(cat + ":  Number of isolates = " + _withB7.ScatterPlotCounts);
                        if (_withB7.RegressionLine != AnalysisOptionsDefaults.RegressionLine)
                            outputStream.WriteLine(cat + ":  Regression line = " + _withB7.RegressionLine);

                        // Resistance Profiles options
                        cat = "Options, Resistance Profiles";
                        // The sort setting is saved under the label "Sort by patient", with
                        // whatever value the option holds.
                        if (_withB7.ResistanceProfilesSortVariable != AnalysisOptionsDefaults.ResistanceProfilesSortVariable)
                            outputStream.WriteLine(cat + ":  Sort by patient = " + _withB7.ResistanceProfilesSortVariable);
                        if (_withB7.ProfilesOmitWithMissingAbx != AnalysisOptionsDefaults.ProfilesOmitWithMissingAbx)
                            outputStream.WriteLine(cat + ":  Omit if missing antibiotics = " + _withB7.ProfilesOmitWithMissingAbx);
                        // The count of missing antibiotics is written as an absolute value. Any
                        // sign it carries is dropped on save.
                        if (_withB7.ProfilesOmitNumMissingAbx != AnalysisOptionsDefaults.ProfilesOmitNumMissingAbx)
                            outputStream.WriteLine(cat + ":  Number of missing antibiotics = " + Math.Abs(_withB7.ProfilesOmitNumMissingAbx));
                        // Grouping intermediate results with susceptible ones and summarising by
                        // isolate are saved as separate True or False lines in the profile
                        // section.
                        if (_withB7.ProfileIntWithSusc != AnalysisOptionsDefaults.ProfileIntWithSusc)
                            outputStream.WriteLine(cat + ":  Group intermediate with susceptible = " + _withB7.ProfileIntWithSusc);
                        if (_withB7.ProfileSummaryByIsolate != AnalysisOptionsDefaults.ProfileSummaryByIsolate)
                            outputStream.WriteLine(cat + ":  Summary by isolate = " + _withB7.ProfileSummaryByIsolate);

                        // Line list options
                        cat = "Options, Isolate Listing";
                        // Encryption of patient details is saved as an isolate listing option,
                        // beside the test interpretation and summary-by-isolate flags.
                        if (_withB7.LineListTestInterpretations != AnalysisOptionsDefaults.LineListTestInterpretations)
                            outputStream.WriteLine(cat + ":  Test interpretations = " + _withB7.LineListTestInterpretations);
                        if (_withB7.EncryptPatientInfo != AnalysisOptionsDefaults.EncryptPatientInfo)
                            outputStream.WriteLine(cat + ":  Encrypt Patient Information = " + _withB7.EncryptPatientInfo);
                        if (_withB7.LineListSummaryByIsolate != AnalysisOptionsDefaults.LineListSummaryByIsolate)
                            outputStream.WriteLine(cat + ":  Summary by isolate = " + _withB7.LineListSummaryByIsolate);

                        // BacTrack options
                        AnalysisAlerts _withB8 = Globals.s_analysisAlerts;
                        // BacTrackUncommonPerct is walked from 1 up to its current upper bound.
                        // The defaults array is read at the same position, so it has to be at
                        // least as long as the current array.
                        int loopTo13 = Information.UBound(_withB8.BacTrackUncommonPerct, 1);
                        for (sorIndex = 1; sorIndex <= loopTo13; sorIndex++)
                        {
                            // BacTrack percentages are compared index by index against the
                            // defaults, and entries 1 to 3 map to the three alert labels. Any
                            // other index would reuse the previous MacroText.
                            if (_withB8.BacTrackUncommonPerct[sorIndex] != AnalysisAlertsDefaults.BacTrackUncommonPerct[sorIndex])
                            {
                                switch (sorIndex)
                                {
                                    case 1:
                                        {
                                            MacroText = "Unusual antibiotic";
                                            break;
                                        }
                                    case 2:
                                        {
                                            MacroText = "Susceptible infrequent";
                                            break;
                                        }
                                    case 3:
                                        {
                                            MacroText = "Non-susceptible infrequent";
                                            break;
                                        }
                                }

                                // For example, a changed first percentage gives "Options,
                                // BacTrack:  Unusual antibiotic = " followed by its value.
                                outputStream.WriteLine("Options, BacTrack:  " + MacroText + " = " + _withB8.BacTrackUncommonPerct[sorIndex]);
                            }
                        }
                        // This switch and the next fill the text for the one-per-patient line.
                        // That line depends on the unit mode, not on a comparison with the
                        // defaults. The duplicate text is filled only here, after the Study line
                        // has already been written.
                        switch (_withB7.AnalysisDuplicateUnit)
                        {
                            case AnalysisOptions.AnalysisDuplicateUnitModes.ByIsolate:
                                {
                                    DuplicateOptionText = "By isolate";
                                    break;
                                }
                            case AnalysisOptions.AnalysisDuplicateUnitModes.ByPatient:
                                {
                                    DuplicateOptionText = "By patient";
                                    break;
                                }
                            case AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype:
                                {
                                    DuplicateOptionText = "By time interval or resistance phenotype";
                                    break;
                                }
                        }

                        // Each one-per-patient method maps to a fixed phrase. A method outside
                        // these cases leaves RunOptionText with the test-method priority text set
                        // earlier, if any.
                        switch (_withB7.OnePerPatientOption)
                        {
                            case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                {
                                    RunOptionText = "First isolate";
                                    break;
                                }
                            case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                {
                                    RunOptionText = "First isolate with antibiotic results";
                                    break;
                                }
                            case AnalysisOptions.OnePerPatientOptions.AverageResultByAbx:
                                {
                                    RunOptionText = "Average result by antibiotic";
                                    break;
                                }
                            case AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx:
                                {
                                    RunOptionText = "Most resistant result by antibiotic";
                                    break;
                                }
                            case AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx:
                                {
                                    RunOptionText = "Most susceptible result by antibiotic";
                                    break;
                                }
                            case AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                                {
                                    RunOptionText = "One result for each interpretation by antibiotic";
                                    break;
                                }
                            case AnalysisOptions.OnePerPatientOptions.FirstIsolate_Adjusted:
                                {
                                    RunOptionText = "First isolate, adjusted";
                                    break;
                                }
                            case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                {
                                    // EARS-Net mode is saved with the format name from
                                    // DataFileFormats instead of a phrase written here.
                                    RunOptionText = DataFileFormats.EARSNetCAESAR;
                                    break;
                                }
                        }

                        // The unit and method line is skipped for by-isolate mode. In that mode
                        // RunOptionText is not saved here.
                        if (_withB7.AnalysisDuplicateUnit != AnalysisOptions.AnalysisDuplicateUnitModes.ByIsolate)
                        {
                            // For example, patient mode with the first-isolate-with-results method
                            // gives "By patient, First isolate with antibiotic results".
                            SaveMacroExpertRuleParameter(outputStream, "One per patient, unit", DuplicateOptionText + ", " + RunOptionText, "");
                        }

                        // These settings go through SaveMacroExpertRuleParameter with the current
                        // and default values as strings. Booleans therefore reach it as "True" or
                        // "False".
                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use time intervals", _withB7.EpisodeIntervalUse.ToString(), AnalysisOptionsDefaults.EpisodeIntervalUse.ToString());
                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use previous isolate for intervals", _withB7.EpisodeIntervalPreviousUse.ToString(), AnalysisOptionsDefaults.EpisodeIntervalPreviousUse.ToString());
                        // Interval lengths are compared and written as absolute values, so the
                        // sign of the stored value is not kept in the file.
                        SaveMacroExpertRuleParameter(outputStream, "One per patient, interval length with previous isolate", Math.Abs(_withB7.EpisodeIntervalPrevious).ToString(), Math.Abs(AnalysisOptionsDefaults.EpisodeIntervalPrevious).ToString());
                        // For example, a stored interval of -30 and a default of 30 both become
                        // "30", so they are passed as equal values.
                        SaveMacroExpertRuleParameter(outputStream, "One per patient, interval length with first isolate", Math.Abs(_withB7.EpisodeIntervalFirst).ToString(), Math.Abs(AnalysisOptionsDefaults.EpisodeIntervalFirst).ToString());

                        // The three phenotype switches are passed in the same way, with their
                        // defaults from AnalysisOptionsDefaults.
                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use resistance phenotypes", _withB7.PhenotypeDefinitionUse.ToString(), AnalysisOptionsDefaults.PhenotypeDefinitionUse.ToString());
                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use major differences for phenotypes", _withB7.PhenotypeDifferencesMajorUse.ToString(), AnalysisOptionsDefaults.PhenotypeDifferencesMajorUse.ToString());
                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use all antibiotics for phenotypes", _withB7.PhenotypeAntibioticsAllUse.ToString(), AnalysisOptionsDefaults.PhenotypeAntibioticsAllUse.ToString());

                        // Phenotype antibiotics get one line per entry and are not compared with
                        // any default. An upper bound of 0 writes no lines. Each entry indexes
                        // s_labDrugs.
                        int loopTo14 = Information.UBound(_withB7.ByPhenotypeAntibiotics, 1);
                        for (sorIndex = 1; sorIndex <= loopTo14; sorIndex++)
                            outputStream.WriteLine("One per patient, antibiotics for phenotypes = " + Globals.s_labDrugs[_withB7.ByPhenotypeAntibiotics[sorIndex]].DrugCodeComplete);

                        // Cluster Options
                        TableString = string.Empty;
                        {
                            // withB9 is a ref alias, so every read below goes straight to the
                            // global cluster detection options.
                            ref var withB9 = ref Globals.s_analysisClusterDetectionOptions;
                            switch (withB9.AnalysisMethod)
                            {
                                case ClusterAnalysisMethod.Undefined:
                                case ClusterAnalysisMethod.SpaceTimePoisson:
                                case ClusterAnalysisMethod.TemporalPoisson:
                                case ClusterAnalysisMethod.SpaceTimeUniform:
                                case ClusterAnalysisMethod.TemporalUniform:
                                case ClusterAnalysisMethod.TemporalMultinomial:
                                case ClusterAnalysisMethod.SpaceTimeMultinomial:
                                case ClusterAnalysisMethod.SpatialMultinomial:
                                    {
                                        
                                        // An analysis type with no case leaves TableString empty,
                                        // so the wrapping below still gives " ()".
                                        switch (withB9.AnalysisType)
                                        {
                                            case ClusterAnalysisType.Retrospective:
                                                {
                                                    TableString = TorroTec.Properties.Resources.NonTranslatedResources.Retrospective;
                                                    break;
                                                }

                                            case ClusterAnalysisType.Prospective:
                                                {
                                                    TableString = TorroTec.Properties.Resources.NonTranslatedResources.Prospective;
                                                    break;
                                                }

                                            case ClusterAnalysisType.SimulatedProspective:
                                                {
                                                    TableString = TorroTec.Properties.Resources.NonTranslatedResources.SimulatedProspective;
                                                    break;
                                                }
                                        }
                                        // Wraps the type in parentheses with a leading space. It
                                        // is left empty for methods outside the list above.
                                        TableString = $" ({TableString})";
                                        break;
                                    }

                                default:
                                    {
                                        TableString = string.Empty;
                                        break;
                                    }
                            }

                            // The method line is written if either the method or the analysis type
                            // differs from its default. TableString carries the type in
                            // parentheses, and only for the listed methods. For example, a
                            // prospective space-time Poisson analysis adds " (Prospective)".
                            if (!(withB9.AnalysisMethod == AnalysisClusterDetectionOptionsDefaults.AnalysisMethod) || !(withB9.AnalysisType == AnalysisClusterDetectionOptionsDefaults.AnalysisType))
                            {
                                // The method name is converted to its macro text by
                                // ClusterDetectionAlgorithms before the type suffix is added.
                                string clusterMethod = ClusterDetectionAlgorithms.MapClusterAnalysisMethodToMacroText(withB9.AnalysisMethod);
                                string text = $"Cluster alerts:  Analysis method = {clusterMethod}{TableString}";
                                outputStream.WriteLine(text);
                            }

                            // The ?? "" on both sides makes a null time unit equal to an empty
                            // one, so neither produces a line against the other.
                            if ((withB9.AnalysisTimeUnit ?? "") != (AnalysisClusterDetectionOptionsDefaults.AnalysisTimeUnit ?? ""))
                                outputStream.WriteLine("Cluster alerts:  Analysis time unit = " + GetTimeIntervalText(withB9.AnalysisTimeUnit));
                            // A start date type outside the two cases leaves StartDate empty. A
                            // specified date is formatted with ToSaTScanString.
                            if (withB9.StartDateType != AnalysisClusterDetectionOptionsDefaults.StartDateType)
                            {
                                switch (withB9.StartDateType)
                                {
                                    case TorroTec.ClusterDetectionDateTypes.FirstIsolateFound_CDC:
                                        {
                                            StartDate = "First isolate found";
                                            break;
                                        }

                                    case TorroTec.ClusterDetectionDateTypes.Specify_CDC:
                                        {
                                            StartDate = withB9.StartDate.ToSaTScanString();
                                            break;
                                        }
                                }

                                outputStream.WriteLine("Cluster alerts:  Start date = " + StartDate);
                            }

                            // The end date follows the same pattern, with "Last isolate found" or
                            // a formatted date.
                            if (!(withB9.EndDateType == AnalysisClusterDetectionOptionsDefaults.EndDateType))
                            {
                                switch (withB9.EndDateType)
                                {
                                    case ClusterDetectionDateTypes.LastIsolateFound_CDC:
                                        {
                                            EndDate = "Last isolate found";
                                            break;
                                        }

                                    case ClusterDetectionDateTypes.Specify_CDC:
                                        {
                                            EndDate = withB9.EndDate.ToSaTScanString();
                                            break;
                                        }
                                }

                                outputStream.WriteLine("Cluster alerts:  End date = " + EndDate);
                            }

                            // The baseline day count is written with interpolation when it differs
                            // from its default.
                            if (!(withB9.NumberOfBaselineDays == AnalysisClusterDetectionOptionsDefaults.NumberOfBaselineDays))
                            {
                                outputStream.WriteLine($"Cluster alerts:  Baseline days = {withB9.NumberOfBaselineDays}");
                            }

                            // The alert format, tables and graphs, and renamed units lines apply
                            // to cluster alert studies only. Other studies skip them even when
                            // those values are set.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                            {
                                ref var enabledSummaries = ref Globals.Analysis.ClusterAlertsSelectedAnalyses;
                                // The format line is written only when at least one of the three
                                // summaries is off. It lists the ones that remain on, joined by
                                // commas.
                                if (!enabledSummaries.DailySignals || !enabledSummaries.Summary || !enabledSummaries.Isolates)
                                {
                                    // For example, with only Summary turned off the list gives
                                    // "DailySignals,Isolates". With all three off the line ends
                                    // right after the equals sign.
                                    var fomat = new List<string>();
                                    if (enabledSummaries.DailySignals)
                                    {
                                        fomat.Add("DailySignals");
                                    }
                                    if (enabledSummaries.Summary)
                                    {
                                        fomat.Add("Summary");
                                    }
                                    if (enabledSummaries.Isolates)
                                    {
                                        fomat.Add("Isolates");
                                    }
                                    outputStream.WriteLine($"Cluster alerts:  Alert format = {string.Join(",", fomat)}");
                                }

                                // defaultAlertFormat is a ref to Globals.Analysis, so the four
                                // flags read below are the current ones.
                                ref var defaultAlertFormat = ref Globals.Analysis;
                                // Any table or graph flag that is turned off causes all four
                                // booleans to be written in fixed order: details tables, details
                                // graphs, summary tables, summary graphs.
                                if (!defaultAlertFormat.ClusterAlertsDetailsShowTables || !defaultAlertFormat.ClusterAlertsDetailsShowGraphs ||
                                    !defaultAlertFormat.ClusterAlertsSummaryShowTables || !defaultAlertFormat.ClusterAlertsSummaryShowGraphs)
                                {
                                    // For example, with only the details tables off, the flags
                                    // give "False,True,True,True".
                                    var flags = string.Join(",", new[] { defaultAlertFormat.ClusterAlertsDetailsShowTables, defaultAlertFormat.ClusterAlertsDetailsShowGraphs, defaultAlertFormat.ClusterAlertsSummaryShowTables, defaultAlertFormat.ClusterAlertsSummaryShowGraphs });
                                    outputStream.WriteLine($"Cluster alerts:  Alert Tables And Graphs = {flags}");
                                }

                                // The renamed units file is not compared with a default. It is
                                // written whenever its name is non-empty.
                                if (!string.IsNullOrEmpty(withB9.RenamedUnitsFile))
                                {
                                    var text = $"Cluster alerts:  Renamed units file = {withB9.RenamedUnitsFile}";
                                    outputStream.WriteLine(text);
                                }
                            }

                            // SaTScan options
                            if (!(withB9.MaxClusterLength == AnalysisClusterDetectionOptionsDefaults.MaxClusterLength))
                                outputStream.WriteLine("Cluster alerts, SaTScan:  MaxTemporalSize = " + withB9.MaxClusterLength);
                            // Concatenation and interpolation format numbers with the current
                            // culture. A p-value written on a system that uses a decimal comma
                            // contains a comma.
                            if (!(withB9.ThresholdPvalue == AnalysisClusterDetectionOptionsDefaults.ThresholdPvalue))
                                outputStream.WriteLine("Cluster alerts, SaTScan:  PValueThreshold = " + withB9.ThresholdPvalue);
                            if (!(withB9.ThresholdRecurrenceInterval == AnalysisClusterDetectionOptionsDefaults.ThresholdRecurrenceInterval))
                                outputStream.WriteLine("Cluster alerts, SaTScan:  RecurrenceIntervalThreshold = " + withB9.ThresholdRecurrenceInterval);
                            if (!(withB9.NumMonteCarloSimulations == AnalysisClusterDetectionOptionsDefaults.NumMonteCarloSimulations))
                                outputStream.WriteLine("Cluster alerts, SaTScan:  MonteCarloSimulations = " + withB9.NumMonteCarloSimulations);
                            // The minimum cases and spatial size lines have a single space after
                            // the colon, while the other SaTScan lines have two.
                            if (!(withB9.MinimumNumberOfCases == AnalysisClusterDetectionOptionsDefaults.MinimumNumberOfCases))
                                outputStream.WriteLine($"Cluster alerts, SaTScan: MinimumNumberOfCases = {withB9.MinimumNumberOfCases}");
                            if (!(withB9.MaxSpatialSizeInPopulationAtRisk == AnalysisClusterDetectionOptionsDefaults.MaxSpatialSizeInPopulationAtRisk))
                                outputStream.WriteLine($"Cluster alerts, SaTScan: MaxSpatialSizeInPopulationAtRisk = {withB9.MaxSpatialSizeInPopulationAtRisk}");
                            if (!(withB9.SpaceNeighborDistance == AnalysisClusterDetectionOptionsDefaults.SpaceNeighborDistance))
                                outputStream.WriteLine("Cluster alerts, SaTScan:  SpaceNeighborDistance = " + withB9.SpaceNeighborDistance);

                            // Additional Information
                            OrCriteria = false;

                            // OrCriteria starts as false and becomes true when any of the three
                            // checks finds a change. A single flag then decides whether the
                            // geography line is written.
                            if (withB9.GeoFileType != AnalysisClusterDetectionOptionsDefaults.GeoFileType)
                                OrCriteria = true;
                            // The geography line is written if the file type changed, or if the
                            // file for the current type differs from its default. File names are
                            // compared as path plus name strings.
                            if (withB9.GeoFileType == (int)FileLocationProvider.LatLong && withB9.GeoFileLatitudeLongitudeFilePath + withB9.GeoFileLatitudeLongitudeFileName != AnalysisClusterDetectionOptionsDefaults.GeoFileLatitudeLongitudeFilePath + AnalysisClusterDetectionOptionsDefaults.GeoFileLatitudeLongitudeFileName)
                                OrCriteria = true;
                            // For neighbor and meta-location files, either pair of path plus name
                            // differing from its default is enough to set the flag.
                            if (withB9.GeoFileType == (int)FileLocationProvider.NeighborsMetaLocations)
                            {
                                if (withB9.GeoFileNeighborsFilePath + withB9.GeoFileNeighborsFileName != AnalysisClusterDetectionOptionsDefaults.GeoFileNeighborsFilePath + AnalysisClusterDetectionOptionsDefaults.GeoFileNeighborsFileName || withB9.GeoFileMetaLocationsFilePath + withB9.GeoFileMetaLocationsFileName != AnalysisClusterDetectionOptionsDefaults.GeoFileMetaLocationsFilePath + AnalysisClusterDetectionOptionsDefaults.GeoFileMetaLocationsFileName)
                                    OrCriteria = true;
                            }

                            // The line starts with Write, and each of the three cases ends it with
                            // WriteLine.
                            if (OrCriteria)
                            {
                                outputStream.Write("Cluster alerts, SaTScan:  AdditionalInformation = ");
                                switch (withB9.GeoFileType)
                                {
                                    case (int)FileLocationProvider.None:
                                        {
                                            outputStream.WriteLine("None");
                                            break;
                                        }

                                    case (int)FileLocationProvider.LatLong:
                                        {
                                            // For example, a path with a comma in a folder name
                                            // becomes the whole combined path in double quotes.
                                            // The Latitude+Longitude text has its own leading
                                            // space, so two spaces follow the equals sign.
                                            TableString = withB9.GeoFileLatitudeLongitudeFilePath + withB9.GeoFileLatitudeLongitudeFileName;
                                            // A path containing a comma is wrapped in double
                                            // quotes. This stops it being split as two values when
                                            // the line is read back.
                                            if (Strings.InStr(TableString, ",", CompareMethod.Binary) > 0)
                                                TableString = "\"" + TableString + "\"";
                                            outputStream.WriteLine(" Latitude+Longitude (" + TableString + ")");
                                            break;
                                        }

                                    case (int)FileLocationProvider.NeighborsMetaLocations:
                                        {
                                            // An automatically created neighbor file is saved as
                                            // the word "Automatic" rather than as a path.
                                            TableString = Conversions.ToString(Interaction.IIf(withB9.GeoFileNeighborsType == (int)TorroTec.FileGenerationSource.AutomaticallyCreated, "Automatic", withB9.GeoFileNeighborsFilePath + withB9.GeoFileNeighborsFileName));
                                            if (Strings.InStr(TableString, ",", CompareMethod.Binary) > 0)
                                                TableString = "\"" + TableString + "\"";
                                            // The meta-locations file follows the same Automatic
                                            // rule and comma quoting. Both are written as a pair
                                            // inside one "Meta-groups (...)" text.
                                            string locationsData = Conversions.ToString(Interaction.IIf(withB9.GeoFileMetaLocationsType == (int)TorroTec.FileGenerationSource.AutomaticallyCreated, "Automatic", withB9.GeoFileMetaLocationsFilePath + withB9.GeoFileMetaLocationsFileName));
                                            if (Strings.InStr(locationsData, ",", CompareMethod.Binary) > 0)
                                                locationsData = "\"" + locationsData + "\"";
                                            outputStream.WriteLine("Meta-groups (" + TableString + ", " + locationsData + ")");
                                            break;
                                        }
                                }
                            }
                        }
                    }

                    // Organisms
                    if (TheMacroSaveSelections.Organisms)
                    {
                        Organism[] TheAnalysisOrgs;
                        TheAnalysisOrgs = Globals.s_analysisOrganisms.ToArray();
                        // The organism list is copied into an array before it is saved.
                        SaveMacroExpertRuleOrganisms(outputStream, TheAnalysisOrgs);
                        // The group-organisms switch is passed with its AnalysisDefaults value as
                        // a string, after the organism list.
                        SaveMacroExpertRuleParameter(outputStream, "Group organisms", Globals.Analysis.GroupOrganismsUser.ToString(), AnalysisDefaults.GroupOrganismsUser.ToString());
                    }

                    // Isolates (via Criteria settings)
                    if (TheMacroSaveSelections.Isolates)
                    {
                        // The exclusion flags and OR setting come from the current analysis and go
                        // to SaveMacroExpertRuleCriteria together with the defaults. This replaces
                        // the value OrCriteria held from the cluster block.
                        ExcludeQC = Globals.Analysis.ExcludeQC;
                        ExcludeScreening = Globals.Analysis.ExcludeScreening;
                        OrCriteria = Globals.Analysis.OrCriteria;
                        Criteria[] TheCriteria2;
                        // Both criteria lists are copied with ToArray into arrays before they are
                        // passed on.
                        TheCriteria2 = Globals.s_criteria.ToArray();
                        Criteria[] TheAbxCriteria2;
                        TheAbxCriteria2 = Globals.s_drugCriteriaAbridged.ToArray();
                        // General criteria are written first and the abridged antibiotic criteria
                        // follow, in that fixed order.
                        SaveMacroExpertRuleCriteria(outputStream, AnalysisDefaults, TheCriteria2, ExcludeQC, ExcludeScreening, OrCriteria);

                        SaveMacroExpertRuleDrugCriteriaAbridged(outputStream, TheAbxCriteria2);
                    }

                    // Data Files
                    if (TheMacroSaveSelections.DataFiles)
                    {
                        // Separate Files is saved first. The file list after it is not compared
                        // with any default.
                        SaveMacroExpertRuleParameter(outputStream, "Separate Files", Globals.Analysis.SeparateFileUser.ToString(), AnalysisDefaults.SeparateFileUser.ToString());
                        // One Data file line is written for each entry of s_analysisFiles, from
                        // index 1. A file in the current data folder gives "Data file = " followed
                        // by only its name.
                        int loopTo15 = Information.UBound(Globals.s_analysisFiles, 1);
                        for (sorIndex = 1; sorIndex <= loopTo15; sorIndex++)
                        {
                            ref var withB11 = ref Globals.s_analysisFiles[sorIndex];
                            // The path is left out when the file sits in the current data folder,
                            // so the macro stays portable between folders.
                            outputStream.WriteLine($"Data file = {((withB11.FilePath ?? "") == (Globals.s_applicationDataPathCurrent ?? "") ? string.Empty : withB11.FilePath)}{withB11.FileName}");
                        }
                    }

                    // Output File(s)
                    if (TheMacroSaveSelections.Output)
                    {
                        // The whole Output block depends only on the output mode differing from
                        // its default. With the default mode, changed file names are not saved.
                        if (Globals.Analysis.OutputMode != AnalysisDefaults.OutputMode)
                        {
                            // The Output line is started with Write, and the branches below
                            // complete it.
                            outputStream.Write("Output = ");
                            // DHIS2 output writes a placeholder file line, followed by one line
                            // for each non-empty DHIS2 setting.
                            if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == (DataFileFormats.DHIS2 ?? ""))
                            {
                                // if the selected output file result destination is DHIS2.
                                outputStream.WriteLine($"{DataFileFormats.DHIS2} File (unusued)");
                                // Each DHIS2 setting gets its own line only when non-empty, in a
                                // fixed order: parent UID, level, metadata file, then output files
                                // 1 to 3.
                                if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID))
                                {
                                    outputStream.WriteLine($"DHIS2: Parent Organisation UID = {Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID}");
                                }
                                // The level is converted to text before the check, so this test
                                // decides on its string form, not on the number itself.
                                if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitLevel.ToString()))
                                {
                                    outputStream.WriteLine($"DHIS2: Parent Organisation Level = {Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitLevel}");
                                }
                                if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName))
                                {
                                    outputStream.WriteLine($"DHIS2: Metadata Filename = {Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName}");
                                }
                                if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName1))
                                {
                                    outputStream.WriteLine($"DHIS2: Output Filename 1 = {Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName1}");
                                }
                                if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName2))
                                {
                                    outputStream.WriteLine($"DHIS2: Output Filename 2 = {Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName2}");
                                }
                                if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName3))
                                {
                                    outputStream.WriteLine($"DHIS2: Output Filename 3 = {Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName3}");
                                }
                            }
                            else
                            {
                                // If the selected output file result destination is not DHIS2.
                                ref var analysisExportFiles = ref Globals.s_analysisExportFiles;
                                // Screen mode is checked first, so the file format is not looked
                                // at when output goes to the screen.
                                if (Globals.Analysis.OutputMode == OutputModes.Screen)
                                    outputStream.WriteLine("Screen");
                                else if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == (TorroTec.DataFileFormats.Folder ?? ""))
                                {
                                    // A folder format saves the first export path in parentheses,
                                    // with no file name and no comma quoting.
                                    outputStream.Write($"{analysisExportFiles.OutputFileFormat} Path ({analysisExportFiles.FirstExportFilePath})");
                                }
                                else
                                {
                                    // For file formats the line is the format name, " File (",
                                    // then one or two names, then ")".
                                    outputStream.Write($"{analysisExportFiles.OutputFileFormat} File (");
                                    // The path is omitted when it matches the current output
                                    // folder. This comparison ignores case.
                                    MacroText = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf(Strings.StrComp(analysisExportFiles.FirstExportFilePath, Globals.s_applicationOutputPathCurrent, CompareMethod.Text) == 0, "", analysisExportFiles.FirstExportFilePath), analysisExportFiles.FirstExportFileName));
                                    if (Strings.InStr(MacroText, ",", CompareMethod.Binary) > 0)
                                        MacroText = "\"" + MacroText + "\"";
                                    outputStream.Write(MacroText);
                                    // A second export file is written only when exactly two files
                                    // are configured.
                                    if (analysisExportFiles.NumExportFiles == 2)
                                    {
                                        // The second name gets the same path removal and comma
                                        // quoting, and it follows the first after a comma and a
                                        // space.
                                        MacroText = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf(Strings.StrComp(analysisExportFiles.SecondExportFilePath, Globals.s_applicationOutputPathCurrent, CompareMethod.Text) == 0, "", analysisExportFiles.SecondExportFilePath), analysisExportFiles.SecondExportFileName));
                                        if (Strings.InStr(MacroText, ",", CompareMethod.Binary) > 0)
                                            MacroText = "\"" + MacroText + "\"";
                                        outputStream.Write(", " + MacroText);
                                    }

                                    outputStream.WriteLine(")");
                                }

                            }

                        }
                    }

                    // BacTrack output options
                    if (TheMacroSaveSelections.IsolateAlerts)
                    {
                        // Isolate alert lines come from two places: three listing flags on the
                        // current analysis, then the alert category flags in s_analysisAlerts.
                        // Each is compared with its own default structure.
                        ref var withB12 = ref Globals.Analysis;
                        if (!(withB12.LineListingIsolateAlerts == AnalysisDefaults.LineListingIsolateAlerts))
                            outputStream.WriteLine("Isolate alerts:  Isolate listing = " + withB12.LineListingIsolateAlerts);
                        if (!(withB12.IsolateAlertListing == AnalysisDefaults.IsolateAlertListing))
                            outputStream.WriteLine("Isolate alerts:  BacTrack listing = " + withB12.IsolateAlertListing);
                        if (!(withB12.IsolateAlertSummary == AnalysisDefaults.IsolateAlertSummary))
                            outputStream.WriteLine("Isolate alerts:  BacTrack summary = " + withB12.IsolateAlertSummary);

                        ref var withB13 = ref Globals.s_analysisAlerts;
                        // Every category flag below becomes a "True" or "False" line only when it
                        // differs from AnalysisAlertsDefaults.
                        if (!(withB13.ShowMicrobiologicalAlerts == AnalysisAlertsDefaults.ShowMicrobiologicalAlerts))
                            outputStream.WriteLine("Isolate alerts:  Microbiological = " + withB13.ShowMicrobiologicalAlerts);
                        if (!(withB13.HighPriority == AnalysisAlertsDefaults.HighPriority))
                            outputStream.WriteLine("Isolate alerts:  High priority = " + withB13.HighPriority);
                        if (!(withB13.MediumPriority == AnalysisAlertsDefaults.MediumPriority))
                            outputStream.WriteLine("Isolate alerts:  Medium priority = " + withB13.MediumPriority);
                        if (!(withB13.LowPriority == AnalysisAlertsDefaults.LowPriority))
                            outputStream.WriteLine("Isolate alerts:  Low priority = " + withB13.LowPriority);
                        if (!(withB13.QualityControl == AnalysisAlertsDefaults.QualityControl))
                            outputStream.WriteLine("Isolate alerts:  Quality control = " + withB13.QualityControl);
                        if (!(withB13.ImportantSpecies == AnalysisAlertsDefaults.ImportantSpecies))
                            outputStream.WriteLine("Isolate alerts:  Important species = " + withB13.ImportantSpecies);
                        if (!(withB13.ImportantResistance == AnalysisAlertsDefaults.ImportantResistance))
                            outputStream.WriteLine("Isolate alerts:  Important resistance = " + withB13.ImportantResistance);
                        if (!(withB13.SaveIsolate == AnalysisAlertsDefaults.SaveIsolate))
                            outputStream.WriteLine("Isolate alerts:  Save isolate = " + withB13.SaveIsolate);
                        if (!(withB13.SendToReferenceLaboratory == AnalysisAlertsDefaults.SendToReferenceLaboratory))
                            outputStream.WriteLine("Isolate alerts:  Send to reference laboratory = " + withB13.SendToReferenceLaboratory);
                        if (!(withB13.OtherAlert == AnalysisAlertsDefaults.OtherAlert))
                            outputStream.WriteLine("Isolate alerts:  Other = " + withB13.OtherAlert);
                        if (!(withB13.InfectionControl == AnalysisAlertsDefaults.InfectionControl))
                            outputStream.WriteLine("Isolate alerts:  Infection control = " + withB13.InfectionControl);
                        if (!(withB13.TherapyComment == AnalysisAlertsDefaults.TherapyComment))
                            outputStream.WriteLine("Isolate alerts:  Therapy comment = " + withB13.TherapyComment);
                        if (!(withB13.ShowLowFrequencyAlerts == AnalysisAlertsDefaults.ShowLowFrequencyAlerts))
                            outputStream.WriteLine("Isolate alerts:  Low frequency = " + withB13.ShowLowFrequencyAlerts);
                        if (!(withB13.ShowInvalidData == AnalysisAlertsDefaults.ShowInvalidData))
                            outputStream.WriteLine("Isolate alerts:  Invalid data = " + withB13.ShowInvalidData);

                        // The intrinsic resistance rule flag is the last alert line written in the
                        // macro section.
                        if (!(withB13.UseIntrinsicResistanceRules == AnalysisAlertsDefaults.UseIntrinsicResistanceRules))
                            outputStream.WriteLine("Isolate alerts:  Use intrinsic resistance rules = " + withB13.UseIntrinsicResistanceRules);
                    }
                }

                // Expert Rule files
                else if (Operators.CompareString(TheSaveType, "SELECTIVE ANTIBIOTIC REPORTING RULES", false) == 0)
                {
                    // The bracketed header is written before any panel or rule lines, so it opens
                    // this section of the file.
                    outputStream.WriteLine("[Expert rules:  Selective antibiotic reporting]");

                    // Selective antibiotic reporting
                    ExpertAbxSelectivePanels saveAbxSelectivePanelDefaults = new ExpertAbxSelectivePanels();
                    // A new panel, after Initialize, is the baseline against which each panel's
                    // three settings are compared.
                    saveAbxSelectivePanelDefaults.Initialize();
                    // The loop runs to the upper bound of s_drugPanels but reads s_profileNames
                    // and s_expertRulesAbxPanels at the same index, so those arrays must be at
                    // least as long.
                    int loopTo16 = Information.UBound(Globals.s_drugPanels, 1);
                    for (sorIndex = 1; sorIndex <= loopTo16; sorIndex++)
                    {
                        // Panels with an empty profile name are skipped. Panel and profile-name
                        // arrays share the same 1-based index.
                        if (!string.IsNullOrEmpty(Globals.s_profileNames[sorIndex]))
                        {
                            // For example, a panel named P with the values True, False and 2 is
                            // saved as "Second-line antibiotics = P (True, False, 2)".
                            ref var withB14 = ref Globals.s_expertRulesAbxPanels[sorIndex];
                            // The panel line is written when any of the three settings differs
                            // from a freshly initialized panel. All three values are then written
                            // together, so a reader can restore the full triple.
                            if (!(withB14.PrintSecondLineIfResistant == saveAbxSelectivePanelDefaults.PrintSecondLineIfResistant) || !(withB14.PrintSecondLineIfFirstLineResistant == saveAbxSelectivePanelDefaults.PrintSecondLineIfFirstLineResistant) || !(withB14.NumberOfFirstLineResistant == saveAbxSelectivePanelDefaults.NumberOfFirstLineResistant))
                                outputStream.WriteLine("Second-line antibiotics = " + Globals.s_profileNames[sorIndex] + " (" + withB14.PrintSecondLineIfResistant + ", " + withB14.PrintSecondLineIfFirstLineResistant + ", " + withB14.NumberOfFirstLineResistant + ")");
                        }
                    }

                    // The user-defined rules are appended after the panel settings and written by
                    // the shared SaveExpertRules routine.
                    SaveExpertRules(outputStream, TheExpertRules, TheSaveType, AnalysisDefaults);
                }
                else if (Operators.CompareString(TheSaveType, "ANTIBIOTIC INTERPRETATION RULES", false) == 0)
                {
                    // The interpretation table is read as five 1-based slots. With any other upper
                    // bound, the fixed list below is written instead, with both ESBL rules marked
                    // inactive and the other three active.
                    outputStream.WriteLine("[Expert rules:  Modify antibiotic interpretations]");

                    // Antibiotic interpretations
                    if (Information.UBound(Globals.s_expertRulesAbxInterpretation, 1) != 5)
                    {
                        // Save default excluded rules
                        outputStream.WriteLine("Interpretation rule = MRS");
                        outputStream.WriteLine("Interpretation rule = ESBL-Confirmed (Inactive)");
                        outputStream.WriteLine("Interpretation rule = ESBL-AmpC-Probable (Inactive)");
                        outputStream.WriteLine("Interpretation rule = BLNAR-Hflu");
                        outputStream.WriteLine("Interpretation rule = Inducible-Clinda");
                    }
                    else
                    {
                        // Each slot writes "Interpretation rule = ", then its fixed name, then "
                        // (Inactive)" or just the line break, depending on RuleEnabled.
                        var loopTo17 = Information.UBound(Globals.s_expertRulesAbxInterpretation, 1);
                        for (sorIndex = 1; sorIndex <= loopTo17; sorIndex++)
                        {
                            outputStream.Write("Interpretation rule = ");
                            ref var withB15 = ref Globals.s_expertRulesAbxInterpretation[sorIndex];
                            // Slot positions 1 to 5 are fixed to these rule names. Reordering the
                            // table would silently rename rules in saved files.
                            switch (sorIndex)
                            {
                                // Antibiotic interpretations
                                case 1:
                                    {
                                        outputStream.Write("MRS");
                                        break;
                                    }
                                case 2:
                                    {
                                        outputStream.Write("ESBL-Confirmed");
                                        break;
                                    }
                                case 3:
                                    {
                                        outputStream.Write("ESBL-AmpC-Probable");
                                        break;
                                    }
                                case 4:
                                    {
                                        outputStream.Write("BLNAR-Hflu");
                                        break;
                                    }
                                case 5:
                                    {
                                        outputStream.Write("Inducible-Clinda");
                                        break;
                                    }
                            }

                            // A disabled rule gets the inactive marker. An enabled one ends the
                            // line with no marker.
                            if (!withB15.RuleEnabled)
                                outputStream.WriteLine(" (Inactive)");
                            else
                                outputStream.WriteLine();
                        }
                    }
                }
                else if (Operators.CompareString(TheSaveType, "ALERT RULES", false) == 0)
                {
                    // An upper bound of 0 for PredefinedExpertRuleSets means no sets are selected,
                    // and this is saved as the word None.
                    outputStream.WriteLine("[Expert rules:  Alerts]");

                    // Predefined expert rule sets
                    if (Information.UBound(Globals.Laboratory.PredefinedExpertRuleSets, 1) == 0)
                        SaveMacroExpertRuleParameter(outputStream, "Expert rule sets", "None", "");
                    else
                    {
                        TableString = string.Empty;
                        ref var withB17 = ref Globals.Laboratory;
                        int loopTo18 = Information.UBound(withB17.PredefinedExpertRuleSets, 1);
                        // The set names are joined with a comma and a space. Three sets A, B and C
                        // give "A, B, C".
                        for (sorIndex = 1; sorIndex <= loopTo18; sorIndex++)
                        {
                            TableString += withB17.PredefinedExpertRuleSets[sorIndex];
                            if (sorIndex < Information.UBound(withB17.PredefinedExpertRuleSets, 1))
                                TableString += ", ";
                        }

                        SaveMacroExpertRuleParameter(outputStream, "Expert rule sets", TableString, "");

                        loopTo18 = Information.UBound(withB17.PredefinedExpertRuleSets, 1);
                        // Disabled-rule lines are grouped by set, in the order the sets were
                        // listed. Each pass scans the whole predefined rule table from index 1.
                        for (sorIndex = 1; sorIndex <= loopTo18; sorIndex++)
                        {
                            int loopTo19 = Information.UBound(Globals.s_expertRulesPreDefined, 1);
                            for (int ExpertRuleIndex = 1; ExpertRuleIndex <= loopTo19; ExpertRuleIndex++)
                            {
                                ExpertRule expertRule = Globals.s_expertRulesPreDefined[ExpertRuleIndex];

                                // Each predefined rule is matched to its set by RuleSource. Only
                                // disabled rules are recorded, because enabled is treated as the
                                // default.
                                if ((expertRule.RuleSource ?? "") == (Globals.Laboratory.PredefinedExpertRuleSets[sorIndex] ?? ""))
                                {
                                    // The label names the set in parentheses, and the saved value
                                    // is the rule's short description.
                                    if (!expertRule.RuleEnabled)
                                        SaveMacroExpertRuleParameter(outputStream, "Expert rule disabled (" + Globals.Laboratory.PredefinedExpertRuleSets[sorIndex] + ")", expertRule.RuleDescriptionShort, "");
                                }
                            }

                            // TableString is appended to again after it has been written. The
                            // appended text is never used after this point.
                            TableString += withB17.PredefinedExpertRuleSets[sorIndex];
                            if (sorIndex < Information.UBound(withB17.PredefinedExpertRuleSets, 1))
                                TableString += ", ";
                        }
                    }

                    // The user rules follow the alert sets. They go through the same
                    // SaveExpertRules call as in the selective reporting branch, with the save
                    // type and the defaults built at the start.
                    SaveExpertRules(outputStream, TheExpertRules, TheSaveType, AnalysisDefaults);
                }
            }
        }
    }
}
