/*
 * Writes the program's current analysis setup, or one of its expert-rule sets, to an already open
 * text stream as labelled "name = value" lines, and a save-type string chooses which section is
 * written. For a macro it reads shared global state: the analysis, options, alerts,
 * cluster-detection settings, data files and export files. It compares most of those values with a
 * default set built at the start, so that mainly the changed settings appear. The caller's
 * selection flags decide which macro sections are written, in a fixed order. Each rule-set branch
 * writes a bracketed header and its own entries, and two of them pass the rest to SaveExpertRules.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO.Properties;
using TorroTec;
using DataFileFormats = TorroTec.DataFileFormats;
using DayOfWeek = System.DayOfWeek;
using FieldTypes = TorroTec.FieldTypes;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        internal partial class ExpertRules
        {
            /// <summary>
            /// TheSaveType must be exactly one of four upper-case strings. TheMacroName is used
            /// only in the macro branch, and TheMacroSaveSelections gates each macro section.
            /// TheExpertRules is passed on to SaveExpertRules for the selective-reporting and alert
            /// branches. None of the ref parameters is assigned here; they are only read. The
            /// stream must already be open: this method writes to it but never opens, flushes or
            /// closes it, so the caller controls where the text ends up and when it is committed.
            /// </summary>
            public static void SaveMacroExpertRulesParameters(ref string TheSaveType, StreamWriter outputStream, ref string TheMacroName, ref MacroSaveSelections TheMacroSaveSelections, ref ExpertRule[] TheExpertRules)
            {
                var defaultExpertRule = new ExpertRule();
                defaultExpertRule.Initialize();
                bool AnalysisDataFiles = default;
                bool AnalysisExcludeScreenOnly = default;
                bool AnalysisOrCriteria = default;
                // These default-valued locals get their contents from InitializeAnalysisParameters
                // further down. Every "changed from default" test in the macro branch compares a
                // global setting with one of these locals, never with a literal, except for the
                // few hard-coded checks noted below.
                Analysis defaultAnalysis = default;
                AnalysisOptions defaultAnalysisOptions = default;
                AnalysisAlerts defaultAnalysisAlerts = default;
                AnalysisExportFiles defaultAnalysisExportFiles = default;
                ClusterAlertOptions defaultAnalysisClusterDetectionOptions = default;
                // This is initialized only inside the selective-reporting branch, just before it
                // is compared with each panel's settings; the other branches never read it.
                ExpertAbxSelectivePanels SelectiveAntibioticsDefault = default;
                // These scratch strings are shared by all branches and reused for unrelated
                // purposes. For example, TempStr1 carries each options-group prefix and later the
                // formatted export file names, and TempStr3 carries an interval suffix in the
                // listing and cluster branches and later the end-date text. Read each one's
                // meaning from its most recent assignment, not from its name.
                string TempStr1 = string.Empty;
                string TempStr2 = string.Empty;
                string TempStr3 = string.Empty;
                string TempStr4 = string.Empty;
                string TempStr5 = string.Empty;
                string TempStr6 = string.Empty;
                string TempStr7 = string.Empty;
                string TempStr8 = string.Empty;
                // The five default structures are passed by ref, and whatever values this call
                // leaves in them are treated as the defaults for the rest of the method. This call
                // must stay ahead of the switch, because otherwise every comparison below would
                // run against unfilled values.
                modAnalysisRoutines.InitializeAnalysisParameters(ref defaultAnalysis, ref defaultAnalysisOptions, ref defaultAnalysisAlerts, ref defaultAnalysisExportFiles, ref defaultAnalysisClusterDetectionOptions);
                // A null save type becomes an empty string, which matches no case, so nothing is
                // written. Matching is exact and case-sensitive, and any unknown string also
                // writes nothing and does not fail.
                switch (TheSaveType ?? "")
                {
                    case "MACROS":
                        {
                            {
                                var withBlock = Globals.Analysis;
                                // The macro name line is always the first line of a macro section,
                                // whatever the selection flags say.
                                SaveMacroExpertRuleParameter(outputStream, "Macro Name", TheMacroName.ToString());
                                if (TheMacroSaveSelections.Laboratory)
                                {
                                    // The null-coalescing on both sides treats a null path as
                                    // empty. When the configuration folder differs from the
                                    // application folder, the laboratory file name is written with
                                    // the configuration folder in front; otherwise the bare file
                                    // name is written.
                                    if ((Globals.s_applicationConfigPath ?? "") != (Globals.ApplicationPath ?? ""))
                                    {
                                        SaveMacroExpertRuleParameter(outputStream, "Laboratory", (Globals.s_applicationConfigPath + Globals.Laboratory.ConfigurationFile).ToString());
                                    }
                                    else
                                    {
                                        SaveMacroExpertRuleParameter(outputStream, "Laboratory", Globals.Laboratory.ConfigurationFile.ToString());
                                    }
                                }
                                // This one flag gates much more than the Study line. The study
                                // description, the overall and per-study options, the BacTrack
                                // percentages, the one-per-patient settings and every
                                // cluster-alert setting below are all inside this block.
                                if (TheMacroSaveSelections.AnalysisType)
                                {
                                    // If no study is chosen (zero), the Study line is skipped, but
                                    // the options and cluster settings that follow in this block
                                    // are still written.
                                    if (withBlock.Study > 0)
                                    {
                                        string strextra2;
                                        TempStr1 = modAnalysisRoutines.GetAnalysisDescription(false);
                                        // Parentheses are removed from the description so that the
                                        // only parentheses on the Study line are the Rows/Columns
                                        // group and the suffixes appended below.
                                        TempStr1 = TempStr1.Replace("(", string.Empty).Replace(")", string.Empty);
                                        // The Study line is started here without a line break.
                                        // Every case of the switch below must either append to it
                                        // or end it with WriteLine, otherwise the next entry would
                                        // run onto the same line.
                                        outputStream.Write("Study = " + TempStr1);
                                        string tempStrCluster = string.Empty;
                                        // Each case adds its own detail to the open Study line.
                                        // tempStrCluster accumulates the row description, and it
                                        // starts empty for every case.
                                        switch (Globals.Analysis.Study)
                                        {
                                            case var @case when @case == AnalysisStudyTypes.RIS:
                                            case var case1 when case1 == AnalysisStudyTypes.SusceptibilitySummary:
                                            case var case2 when case2 == AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                            case var case3 when case3 == AnalysisStudyTypes.MultiFileRisAndDistributions:
                                                {
                                                    // tempStrColumn is filled only by the summary
                                                    // branch; it holds the chosen percentage columns
                                                    // joined by "+".
                                                    var tempStrColumn = string.Empty;
                                                    switch (Globals.Analysis.Study)
                                                    {
                                                        case var case4 when case4 == AnalysisStudyTypes.RIS:
                                                            {
                                                                // For the RIS study, the tables/graphs text is
                                                                // written straight after the description, before the
                                                                // Rows group. The summary study writes it after its
                                                                // parentheses instead.
                                                                strextra2 = GetTablesAndGraphsMacroTest(Globals.Analysis.RisShowTables, Globals.Analysis.RisShowGraphs);
                                                                outputStream.Write(strextra2);
                                                                // The row description chains up to three variables.
                                                                // A second variable is looked up only if the first
                                                                // is set, and a third only if the second is set.
                                                                // Each number indexes s_labDataFields, so it must be
                                                                // within that array's bounds. Date-typed fields get
                                                                // " by " followed by their interval text. For
                                                                // example, a date field followed by a non-date field
                                                                // gives "<date name> by <interval text>+<other
                                                                // name>".
                                                                if (Globals.Analysis.RisRowVariable1 > 0)
                                                                {
                                                                    tempStrCluster = Globals.s_labDataFields[Globals.Analysis.RisRowVariable1].dbName;
                                                                    if ((Globals.s_labDataFields[Globals.Analysis.RisRowVariable1].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                                    {
                                                                        tempStrCluster += " by " + GetTimeIntervalText(Globals.Analysis.RisRowTimeInterval1);
                                                                    }
                                                                    if (Globals.Analysis.RisRowVariable2 > 0)
                                                                    {
                                                                        tempStrCluster += "+" + Globals.s_labDataFields[Globals.Analysis.RisRowVariable2].dbName;
                                                                        if ((Globals.s_labDataFields[Globals.Analysis.RisRowVariable2].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                                        {
                                                                            tempStrCluster += " by " + GetTimeIntervalText(Globals.Analysis.RisRowTimeInterval2);
                                                                        }
                                                                        if (Globals.Analysis.RisRowVariable3 > 0)
                                                                        {
                                                                            tempStrCluster += "+" + Globals.s_labDataFields[Globals.Analysis.RisRowVariable3].dbName;
                                                                            if ((Globals.s_labDataFields[Globals.Analysis.RisRowVariable3].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                                            {
                                                                                tempStrCluster += " by " + GetTimeIntervalText(Globals.Analysis.RisRowTimeInterval3);
                                                                            }
                                                                        }
                                                                    }
                                                                }

                                                                // The Rows group is written only when a first row
                                                                // variable exists. Otherwise the Study line holds
                                                                // just the description and the tables/graphs text,
                                                                // and the WriteLine after the inner switch ends it.
                                                                if (Globals.Analysis.RisRowVariable1 > 0)
                                                                {
                                                                    outputStream.WriteLine(" (Rows = " + tempStrCluster + TempStr3 + ")");
                                                                }

                                                                break;
                                                            }

                                                        default:
                                                            {
                                                                // This default branch serves the three summary-style
                                                                // studies. strextra2 is reset so that a study type
                                                                // that writes no tables/graphs text adds nothing.
                                                                strextra2 = string.Empty;
                                                                foreach (var item in Globals.Analysis.RisSummaryColumnVariables)
                                                                {
                                                                    // The "+" separator goes before every label except
                                                                    // the first. For example, the items Susceptible then
                                                                    // Resistant give "%Susceptible+%Resistant".
                                                                    if (!string.IsNullOrEmpty(tempStrColumn))
                                                                        tempStrColumn += "+";
                                                                    switch (item)
                                                                    {
                                                                        case SusceptibilitySummaryTypes.Susceptible:
                                                                            {
                                                                                tempStrColumn += "%Susceptible";
                                                                                break;
                                                                            }

                                                                        case SusceptibilitySummaryTypes.Resistant:
                                                                            {
                                                                                tempStrColumn += "%Resistant";
                                                                                break;
                                                                            }

                                                                        case SusceptibilitySummaryTypes.I_NS:
                                                                            {
                                                                                tempStrColumn += "%Non-Susceptible";
                                                                                break;
                                                                            }

                                                                        case SusceptibilitySummaryTypes.NR:
                                                                            {
                                                                                tempStrColumn += "%Non-Resistant";
                                                                                break;
                                                                            }

                                                                        case SusceptibilitySummaryTypes.Intermediate:
                                                                            {
                                                                                tempStrColumn += "%Intermediate";
                                                                                break;
                                                                            }

                                                                        case SusceptibilitySummaryTypes.SDD:
                                                                            {
                                                                                tempStrColumn += "%Susceptible-Dose-Dependent";
                                                                                break;
                                                                            }

                                                                        case SusceptibilitySummaryTypes.WildType:
                                                                            {
                                                                                tempStrColumn += "%Wild-Type";
                                                                                break;
                                                                            }

                                                                        case SusceptibilitySummaryTypes.NWT:
                                                                            {
                                                                                tempStrColumn += "%Non-Wild-Type";
                                                                                break;
                                                                            }
                                                                    }
                                                                }

                                                                switch (Globals.Analysis.Study)
                                                                {
                                                                    case var case5 when case5 == AnalysisStudyTypes.SusceptibilitySummary:
                                                                        {
                                                                            // For the single-file summary, the tables/graphs
                                                                            // text is computed here and written after the
                                                                            // closing parenthesis of the Rows/Columns group.
                                                                            strextra2 = GetTablesAndGraphsMacroTest(Globals.Analysis.RisSummaryShowTables, Globals.Analysis.RisSummaryShowGraphs);
                                                                            {
                                                                                var withBlock1 = Globals.Analysis;
                                                                                // Unlike the RIS branch, the first summary row
                                                                                // variable is looked up without a "> 0" test, so
                                                                                // this study always writes a Rows entry and expects
                                                                                // that variable to index a valid field. The second
                                                                                // and third variables follow the same chained rule
                                                                                // as before.
                                                                                tempStrCluster = Globals.s_labDataFields[withBlock1.RisSummaryRowVariable1].dbName;
                                                                                if ((Globals.s_labDataFields[withBlock1.RisSummaryRowVariable1].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                                                {
                                                                                    tempStrCluster += " by " + GetTimeIntervalText(withBlock1.RisSummaryRowTimeInterval1);
                                                                                }
                                                                                if (withBlock1.RisSummaryRowVariable2 > 0)
                                                                                {
                                                                                    tempStrCluster += "+" + Globals.s_labDataFields[withBlock1.RisSummaryRowVariable2].dbName;
                                                                                    if ((Globals.s_labDataFields[withBlock1.RisSummaryRowVariable2].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                                                    {
                                                                                        tempStrCluster += " by " + GetTimeIntervalText(withBlock1.RisSummaryRowTimeInterval2);
                                                                                    }
                                                                                    if (withBlock1.RisSummaryRowVariable3 > 0)
                                                                                    {
                                                                                        tempStrCluster += "+" + Globals.s_labDataFields[withBlock1.RisSummaryRowVariable3].dbName;
                                                                                        if ((Globals.s_labDataFields[withBlock1.RisSummaryRowVariable3].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                                                        {
                                                                                            tempStrCluster += " by " + GetTimeIntervalText(withBlock1.RisSummaryRowTimeInterval3);
                                                                                        }
                                                                                    }
                                                                                }
                                                                            }

                                                                            // A typical result is " (Rows = <field>+<field>,
                                                                            // Columns = %Susceptible+%Resistant)" followed by
                                                                            // the tables/graphs text.
                                                                            outputStream.Write(" (Rows = " + tempStrCluster + ", " + "Columns = " + tempStrColumn + ")" + strextra2);
                                                                            break;
                                                                        }

                                                                    case var case6 when case6 == AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                                                        {
                                                                            // The multi-file summary always uses the fixed word
                                                                            // "Filename" as its row label and writes no
                                                                            // tables/graphs text. MultiFileRisAndDistributions
                                                                            // matches neither inner case, so for that study the
                                                                            // description alone is written before the line ends.
                                                                            outputStream.Write(" (Rows = " + "Filename" + ", " + "Columns = " + tempStrColumn + ")");
                                                                            break;
                                                                        }
                                                                }

                                                                break;
                                                            }
                                                    }

                                                    // This one line break ends the Study line for all
                                                    // four RIS-style studies, whichever inner branch
                                                    // ran.
                                                    outputStream.WriteLine();
                                                    outputStream.Write("Study Antibiotics = ");
                                                    // The antibiotic lists here are 1-based: loops start
                                                    // at 1 and slot 0 is never written. An upper bound
                                                    // of 0 therefore means the list is empty, and "All"
                                                    // is written in that case as well as when the
                                                    // AllAntibiotics flag is set.
                                                    if (withBlock.AllAntibiotics || Microsoft.VisualBasic.Information.UBound(withBlock.HistogramAntibiotics, 1) == 0)
                                                    {
                                                        outputStream.Write("All");
                                                    }
                                                    else
                                                    {
                                                        int loopTo = Microsoft.VisualBasic.Information.UBound(withBlock.HistogramAntibiotics, 1);
                                                        // Each entry is a drug-list index whose complete
                                                        // drug code is written. A comma and space go between
                                                        // codes but not after the last, so an upper bound of
                                                        // 3 gives "<code1>, <code2>, <code3>".
                                                        for (int i = 1; i <= loopTo; i++)
                                                        {
                                                            outputStream.Write(Globals.s_labDrugs[withBlock.HistogramAntibiotics[i]].DrugCodeComplete);
                                                            if (i != Microsoft.VisualBasic.Information.UBound(withBlock.HistogramAntibiotics, 1))
                                                            {
                                                                outputStream.Write(", ");
                                                            }
                                                        }
                                                    }

                                                    outputStream.WriteLine();
                                                    break;
                                                }

                                            case var case5 when case5 == AnalysisStudyTypes.ScatterplotSameTestMethod:
                                            case var case6 when case6 == AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                                                {
                                                    // Scatterplots need no Rows/Columns description. The
                                                    // two axis antibiotic numbers index s_labDrugs, and
                                                    // the line ends here with both drug codes.
                                                    outputStream.WriteLine(" (X = " + Globals.s_labDrugs[withBlock.XAxisAntibioticNum].DrugCodeComplete + ", " + "Y = " + Globals.s_labDrugs[withBlock.YAxisAntibioticNum].DrugCodeComplete + ")");
                                                    break;
                                                }

                                            case var case5 when case5 == AnalysisStudyTypes.ResistanceProfiles:
                                                {
                                                    // Only the Summary and ListingAndSummary options
                                                    // describe rows and columns. A listing-only profile
                                                    // study writes just the description, which the
                                                    // WriteLine after this block ends.
                                                    if (withBlock.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.Summary || withBlock.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.ListingAndSummary)
                                                    {
                                                        // The first profile row variable is a code from 0 to
                                                        // 5 chosen among fixed profile groupings, not a
                                                        // field index. Any other value leaves tempStrCluster
                                                        // empty.
                                                        switch (withBlock.ProfileSummaryRowVariable1)
                                                        {
                                                            case 0:
                                                                {
                                                                    tempStrCluster = "RESISTANCE PROFILE";
                                                                    break;
                                                                }

                                                            case 1:
                                                                {
                                                                    tempStrCluster = "RESISTANCE CLASSES";
                                                                    break;
                                                                }

                                                            case 2:
                                                                {
                                                                    tempStrCluster = "NUMBER OF ANTIBIOTICS";
                                                                    break;
                                                                }

                                                            case 3:
                                                                {
                                                                    tempStrCluster = "NUMBER OF CLASSES";
                                                                    break;
                                                                }

                                                            case 4:
                                                                {
                                                                    tempStrCluster = ">=NUMBER OF ANTIBIOTICS";
                                                                    break;
                                                                }

                                                            case 5:
                                                                {
                                                                    tempStrCluster = ">=NUMBER OF CLASSES";
                                                                    break;
                                                                }
                                                        }

                                                        // The second and third profile row variables are
                                                        // real field indexes and follow the same chained
                                                        // rule and date-interval suffix as the other
                                                        // studies.
                                                        if (withBlock.ProfileSummaryRowVariable2 > 0)
                                                        {
                                                            tempStrCluster += "+" + Globals.s_labDataFields[withBlock.ProfileSummaryRowVariable2].dbName;
                                                            if ((Globals.s_labDataFields[withBlock.ProfileSummaryRowVariable2].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                            {
                                                                tempStrCluster += " by " + GetTimeIntervalText(withBlock.ProfileSummaryRowTimeInterval2);
                                                            }
                                                            if (withBlock.ProfileSummaryRowVariable3 > 0)
                                                            {
                                                                tempStrCluster += "+" + Globals.s_labDataFields[withBlock.ProfileSummaryRowVariable3].dbName;
                                                                if ((Globals.s_labDataFields[withBlock.ProfileSummaryRowVariable3].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                                {
                                                                    tempStrCluster += " by " + GetTimeIntervalText(withBlock.ProfileSummaryRowTimeInterval3);
                                                                }
                                                            }
                                                        }

                                                        outputStream.Write(" (Rows = " + tempStrCluster + ", ");
                                                        // The tables/graphs text and the " (Cluster alerts)"
                                                        // suffix are appended after the Columns entry, in
                                                        // that order.
                                                        strextra2 = GetTablesAndGraphsMacroTest(withBlock.ProfileSummaryShowTables, withBlock.ProfileSummaryShowGraphs);
                                                        string strextra3;
                                                        if (withBlock.ProfileSummaryClusterDetection)
                                                        {
                                                            strextra3 = " (Cluster alerts)";
                                                        }
                                                        else
                                                        {
                                                            strextra3 = string.Empty;
                                                        }

                                                        // The profile column variable always gets " by " and
                                                        // its interval text, whether or not the field is a
                                                        // date. This differs from the listing branch, which
                                                        // checks the field type first.
                                                        outputStream.Write("Columns = " + Globals.s_labDataFields[withBlock.ProfileSummaryColumnVariable].dbName + " by " + GetTimeIntervalText(withBlock.ProfileSummaryColumnTimeInterval) + ")" + strextra2 + strextra3);
                                                    }

                                                    outputStream.WriteLine();
                                                    // The profile antibiotic count is written only when
                                                    // it is positive; zero or negative values add no
                                                    // line.
                                                    if (withBlock.ProfileSelectionNumber > 0)
                                                    {
                                                        outputStream.WriteLine("Profile antibiotics = " + withBlock.ProfileSelectionNumber.ToString());
                                                    }

                                                    // The same cluster-detection flag that produced the
                                                    // " (Cluster alerts)" suffix is also written as its
                                                    // own line, but only when it differs from the
                                                    // default analysis value.
                                                    if (withBlock.ProfileSummaryClusterDetection != defaultAnalysis.ProfileSummaryClusterDetection)
                                                    {
                                                        outputStream.WriteLine("Resistance profile clusters= " + withBlock.ProfileSummaryClusterDetection.ToString());
                                                    }

                                                    break;
                                                }

                                            case var case7 when case7 == AnalysisStudyTypes.IsolateListing:
                                            case var case8 when case8 == AnalysisStudyTypes.IsolateListingSummary:
                                                {
                                                    // The summary description appears either when the
                                                    // listing is set to include a summary or when the
                                                    // study itself is the listing-summary type. A plain
                                                    // listing just ends the Study line.
                                                    if (withBlock.LineListingAndSummary || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary)
                                                    {
                                                        tempStrCluster = Globals.s_labDataFields[withBlock.ListingSummaryRowVariable1].dbName;
                                                        if ((Globals.s_labDataFields[withBlock.ListingSummaryRowVariable1].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                        {
                                                            tempStrCluster += " by " + GetTimeIntervalText(withBlock.ListingSummaryRowTimeInterval1);
                                                        }
                                                        if (withBlock.ListingSummaryRowVariable2 > 0)
                                                        {
                                                            tempStrCluster += "+" + Globals.s_labDataFields[withBlock.ListingSummaryRowVariable2].dbName;
                                                            if ((Globals.s_labDataFields[withBlock.ListingSummaryRowVariable2].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                            {
                                                                tempStrCluster += " by " + GetTimeIntervalText(withBlock.ListingSummaryRowTimeInterval2);
                                                            }
                                                            if (withBlock.ListingSummaryRowVariable3 > 0)
                                                            {
                                                                tempStrCluster += "+" + Globals.s_labDataFields[withBlock.ListingSummaryRowVariable3].dbName;
                                                                if ((Globals.s_labDataFields[withBlock.ListingSummaryRowVariable3].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                                {
                                                                    tempStrCluster += " by " + GetTimeIntervalText(withBlock.ListingSummaryRowTimeInterval3);
                                                                }
                                                            }
                                                        }

                                                        outputStream.Write(" (Rows = " + tempStrCluster + ", ");
                                                        // A column interval suffix is built only for a real,
                                                        // date-typed column. A column equal to
                                                        // NoneOptionValue, or a non-date column, leaves
                                                        // TempStr3 empty.
                                                        if (withBlock.ListingSummaryColumnVariable != modAnalysisRoutines.NoneOptionValue)
                                                        {
                                                            if ((Globals.s_labDataFields[withBlock.ListingSummaryColumnVariable].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                                                            {
                                                                TempStr3 = " by " + GetTimeIntervalText(withBlock.ListingSummaryColumnTimeInterval);
                                                            }
                                                            else
                                                            {
                                                                TempStr3 = string.Empty;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            TempStr3 = string.Empty;
                                                        }

                                                        strextra2 = GetTablesAndGraphsMacroTest(withBlock.LineListingSummaryShowTables, withBlock.LineListingSummaryShowGraphs);
                                                        string strextra3;
                                                        if (withBlock.LineListingSummaryClusterDetection)
                                                        {
                                                            strextra3 = " (Cluster alerts)";
                                                        }
                                                        else
                                                        {
                                                            strextra3 = string.Empty;
                                                        }

                                                        // With no column variable, the entry reads "Columns
                                                        // = [None])" plus any suffixes. Otherwise the column
                                                        // field name, its optional interval text and then
                                                        // the suffixes follow.
                                                        if (withBlock.ListingSummaryColumnVariable == modAnalysisRoutines.NoneOptionValue)
                                                        {
                                                            outputStream.WriteLine("Columns = [None])" + strextra2 + strextra3);
                                                        }
                                                        else
                                                        {
                                                            outputStream.WriteLine("Columns = " + Globals.s_labDataFields[withBlock.ListingSummaryColumnVariable].dbName + TempStr3 + ")" + strextra2 + strextra3);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        outputStream.WriteLine();
                                                    }

                                                    break;
                                                }

                                            // BacTrack and isolate-alert studies have no extra
                                            // Study-line detail, so only the line break is
                                            // written.
                                            case var case7 when case7 == AnalysisStudyTypes.BacTrack:
                                            case var case8 when case8 == AnalysisStudyTypes.IsolateAlerts:
                                                {
                                                    outputStream.WriteLine();
                                                    break;
                                                }

                                            case var case7 when case7 == AnalysisStudyTypes.CompareDictionaries:
                                                {
                                                    outputStream.WriteLine();
                                                    break;
                                                }

                                            case var case5 when case5 == AnalysisStudyTypes.ClusterAlerts:
                                                {
                                                    // For cluster alerts, each row variable is checked
                                                    // on its own, not as a chain. A value of -1 stands
                                                    // for the resistance-profile pseudo-field, a
                                                    // positive value is a field index, and 0 or other
                                                    // negatives add nothing. So a set second variable
                                                    // still appears when the first is 0, with its
                                                    // leading "+".
                                                    switch (withBlock.ClusterAlertsRowVariable1)
                                                    {
                                                        case var case9 when case9 == -1:
                                                            {
                                                                tempStrCluster = CommonFields.ResistanceProfiles.Profile;
                                                                break;
                                                            }

                                                        case var case42 when case42 > 0:
                                                            {
                                                                tempStrCluster = Globals.s_labDataFields[withBlock.ClusterAlertsRowVariable1].dbName;
                                                                break;
                                                            }
                                                    }

                                                    switch (withBlock.ClusterAlertsRowVariable2)
                                                    {
                                                        case var case10 when case10 == -1:
                                                            {
                                                                tempStrCluster += "+" + CommonFields.ResistanceProfiles.Profile;
                                                                break;
                                                            }

                                                        case var case43 when case43 > 0:
                                                            {
                                                                tempStrCluster += "+" + Globals.s_labDataFields[withBlock.ClusterAlertsRowVariable2].dbName;
                                                                break;
                                                            }
                                                    }

                                                    switch (withBlock.ClusterAlertsRowVariable3)
                                                    {
                                                        case var case11 when case11 == -1:
                                                            {
                                                                tempStrCluster += "+" + CommonFields.ResistanceProfiles.Profile;
                                                                break;
                                                            }

                                                        case var case44 when case44 > 0:
                                                            {
                                                                tempStrCluster += "+" + Globals.s_labDataFields[withBlock.ClusterAlertsRowVariable3].dbName;
                                                                break;
                                                            }
                                                    }

                                                    outputStream.Write(" (Rows = " + tempStrCluster + ", ");
                                                    // The cluster column always gets " by " and the
                                                    // interval text, and the tables/graphs text uses the
                                                    // summary flags, not the details flags.
                                                    TempStr3 = " by " + GetTimeIntervalText(withBlock.ClusterAlertsColumnTimeInterval);
                                                    strextra2 = GetTablesAndGraphsMacroTest(withBlock.ClusterAlertsSummaryShowTables, withBlock.ClusterAlertsSummaryShowGraphs);
                                                    outputStream.Write("Columns = " + Globals.s_labDataFields[withBlock.ClusterAlertsColumnVariable].dbName + TempStr3 + ")" + strextra2);

                                                    outputStream.WriteLine();
                                                    // As in the profile study, the cluster profile
                                                    // antibiotic count is written only when it is
                                                    // greater than zero.
                                                    if (withBlock.ClusterAlertsProfileSelectionNumber > 0)
                                                    {
                                                        outputStream.WriteLine("Cluster Profile antibiotics = " + withBlock.ClusterAlertsProfileSelectionNumber.ToString());
                                                    }

                                                    break;
                                                }
                                        }
                                    }       // END STUDIES

                                    {
                                        // Each option line is written only when its value differs
                                        // from the default options filled at the start. TempStr1
                                        // holds the group prefix, which is followed by a colon and
                                        // two spaces. This block runs even when no study is
                                        // selected.
                                        var withBlock2 = Globals.s_analysisOptions;
                                        TempStr1 = "Options, Overall";
                                        if (withBlock2.UseExpertInterpretations != defaultAnalysisOptions.UseExpertInterpretations)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Use Expert Interpretation = " + withBlock2.UseExpertInterpretations.ToString());
                                        }
                                        if (withBlock2.UseDynamicBreakpoints != defaultAnalysisOptions.UseDynamicBreakpoints)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Use dynamic breakpoints = " + withBlock2.UseDynamicBreakpoints.ToString());
                                        }
                                        TempStr1 = "Options, %RIS and Test measurements";
                                        if (withBlock2.HistogramQCLines != defaultAnalysisOptions.HistogramQCLines)
                                        {
                                            // The quality-control flag is compared, but the line
                                            // records the chosen strain name rather than the flag
                                            // itself.
                                            outputStream.WriteLine(TempStr1 + ":  Lines = Quality control (" + withBlock2.HistogramQCStrain + ")");
                                        }
                                        if (withBlock2.HistogramEnableMICPanels != defaultAnalysisOptions.HistogramEnableMICPanels)
                                        {
                                            // The enable-panels flag decides whether the line is
                                            // written; the panel name is what gets written.
                                            outputStream.WriteLine(TempStr1 + ":  MIC Panel = " + withBlock2.HistogramMICPanel);
                                        }
                                        if (withBlock2.HistogramShowLegend != defaultAnalysisOptions.HistogramShowLegend)
                                        {
                                            outputStream.WriteLine(TempStr1 + ": Show legend = " + withBlock2.HistogramShowLegend.ToString());
                                        }
                                        if (withBlock2.DoNotRoundHalfDilutions != defaultAnalysisOptions.DoNotRoundHalfDilutions)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Do not round half-dilutions = " + withBlock2.DoNotRoundHalfDilutions.ToString());
                                        }
                                        if (withBlock2.RISCounts != defaultAnalysisOptions.RISCounts)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Number of isolates = " + withBlock2.RISCounts.ToString());
                                        }
                                        if (withBlock2.CombineTestMethods != defaultAnalysisOptions.CombineTestMethods)
                                        {
                                            // The priority code from 0 to 5 selects an ordering of
                                            // the three test methods, most preferred first. Codes
                                            // outside that range leave TempStr4 at its initial
                                            // empty string, which gives "()" after the flag.
                                            switch (withBlock2.CombineTestMethodsPriority)
                                            {
                                                case var case12 when case12 == 0:
                                                    {
                                                        TempStr4 = "Etest > MIC > Disk";
                                                        break;
                                                    }

                                                case var case13 when case13 == 1:
                                                    {
                                                        TempStr4 = "Etest > Disk > MIC";
                                                        break;
                                                    }

                                                case var case14 when case14 == 2:
                                                    {
                                                        TempStr4 = "MIC > Etest > Disk";
                                                        break;
                                                    }

                                                case var case15 when case15 == 3:
                                                    {
                                                        TempStr4 = "MIC > Disk > Etest";
                                                        break;
                                                    }

                                                case var case16 when case16 == 4:
                                                    {
                                                        TempStr4 = "Disk > Etest > MIC";
                                                        break;
                                                    }

                                                case var case17 when case17 == 5:
                                                    {
                                                        TempStr4 = "Disk > MIC > Etest";
                                                        break;
                                                    }
                                            }

                                            outputStream.WriteLine(TempStr1 + ":  Combine test methods = " + withBlock2.CombineTestMethods.ToString() + " (" + TempStr4 + ")");
                                        }
                                        // If either bound differs from its default, both bounds
                                        // are written. The low disk value is written with 2 added
                                        // and the high value as stored, so a low of 4 and a high
                                        // of 40 produce "6-40".
                                        if (withBlock2.LowDiskValue != defaultAnalysisOptions.LowDiskValue | withBlock2.HighDiskValue != defaultAnalysisOptions.HighDiskValue)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Disk diffusion range = " + (withBlock2.LowDiskValue + 2).ToString() + "-" + withBlock2.HighDiskValue.ToString());
                                        }
                                        // The MIC range follows the same rule: if either bound
                                        // changes, both bounds are written as stored, joined by a
                                        // hyphen.
                                        if (withBlock2.LowMicValue != defaultAnalysisOptions.LowMicValue | withBlock2.HighMicValue != defaultAnalysisOptions.HighMicValue)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  MIC range = " + withBlock2.LowMicValue.ToString() + "-" + withBlock2.HighMicValue.ToString());
                                        }
                                        // The enforce flag is not compared with the defaults: it
                                        // is written whenever it is on. The minimum count line
                                        // follows only when the count is not the fixed value 20.
                                        if (withBlock2.RIS_EnableMinimumNumberOfIsolates)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Enforce minimum number of isolates = " + withBlock2.RIS_EnableMinimumNumberOfIsolates.ToString());
                                            if (withBlock2.RIS_MinimumNumberOfIsolates != 20)
                                            {
                                                outputStream.WriteLine(TempStr1 + ":  Minimum number of isolates = " + withBlock2.RIS_MinimumNumberOfIsolates.ToInvariant());
                                            }
                                        }
                                        // The percentage setting works the same way: the flag line
                                        // is written whenever it is enabled, and the threshold
                                        // line only when it is not 20.
                                        if (withBlock2.RIS_EnableMinimumPercentageOfIsolates)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Enforce minimum percentage of isolates = " + withBlock2.RIS_EnableMinimumPercentageOfIsolates.ToString());
                                            if (withBlock2.RIS_MinimumPercentageOfIsolates != 20)
                                            {
                                                outputStream.WriteLine(TempStr1 + ":  Minimum percentage of isolates = " + withBlock2.RIS_MinimumPercentageOfIsolates.ToInvariant());
                                            }
                                        }

                                        TempStr1 = "Options, Scatterplot";
                                        if (withBlock2.ScatterPlotCounts != defaultAnalysisOptions.ScatterPlotCounts)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Number of isolates = " + withBlock2.ScatterPlotCounts.ToString());
                                        }
                                        if (withBlock2.RegressionLine != defaultAnalysisOptions.RegressionLine)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Regression line = " + withBlock2.RegressionLine.ToString());
                                        }

                                        TempStr1 = "Options, Resistance Profiles";
                                        if (withBlock2.ResistanceProfilesSortVariable != defaultAnalysisOptions.ResistanceProfilesSortVariable)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Sort by patient = " + withBlock2.ResistanceProfilesSortVariable.ToString());
                                        }
                                        if (withBlock2.ProfilesOmitWithMissingAbx != defaultAnalysisOptions.ProfilesOmitWithMissingAbx)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Omit if missing antibiotics = " + withBlock2.ProfilesOmitWithMissingAbx.ToString());
                                        }
                                        if (withBlock2.ProfilesOmitNumMissingAbx != defaultAnalysisOptions.ProfilesOmitNumMissingAbx)
                                        {
                                            // The number of missing antibiotics is written as its
                                            // absolute value, so a stored negative number appears
                                            // without its sign.
                                            outputStream.WriteLine(TempStr1 + ":  Number of missing antibiotics = " + Math.Abs(withBlock2.ProfilesOmitNumMissingAbx).ToString());
                                        }
                                        if (withBlock2.ProfileIntWithSusc != defaultAnalysisOptions.ProfileIntWithSusc)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Group intermediate with susceptible = " + withBlock2.ProfileIntWithSusc.ToString());
                                        }
                                        if (withBlock2.ProfileSummaryByIsolate != defaultAnalysisOptions.ProfileSummaryByIsolate)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Summary by isolate = " + withBlock2.ProfileSummaryByIsolate.ToString());
                                        }

                                        TempStr1 = "Options, Isolate Listing";
                                        if (withBlock2.LineListTestInterpretations != defaultAnalysisOptions.LineListTestInterpretations)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Test interpretations = " + withBlock2.LineListTestInterpretations.ToString());
                                        }
                                        if (withBlock2.EncryptPatientInfo != defaultAnalysisOptions.EncryptPatientInfo)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Encrypt Patient Information = " + withBlock2.EncryptPatientInfo.ToString());
                                        }
                                        if (withBlock2.LineListSummaryByIsolate != defaultAnalysisOptions.LineListSummaryByIsolate)
                                        {
                                            outputStream.WriteLine(TempStr1 + ":  Summary by isolate = " + withBlock2.LineListSummaryByIsolate.ToString());
                                        }
                                    }       // END OPTIONS

                                    {
                                        var withBlock3 = Globals.s_analysisAlerts;
                                        // The BacTrack percentages are compared slot by slot with
                                        // the default array from slot 1. This relies on the
                                        // default array being at least as long as the current one.
                                        var loopTo1 = Microsoft.VisualBasic.Information.UBound(withBlock3.BacTrackUncommonPerct, 1);
                                        for (int i = 1; i <= loopTo1; i++)
                                        {
                                            if (withBlock3.BacTrackUncommonPerct[i] != defaultAnalysisAlerts.BacTrackUncommonPerct[i])
                                            {
                                                // Slots 1 to 3 map to the three labels. For example,
                                                // slot 2 holding a non-default value of 5 writes
                                                // "Options, BacTrack:  Susceptible infrequent = 5".
                                                switch (i)
                                                {
                                                    case var case18 when case18 == 1:
                                                        {
                                                            TempStr1 = "Unusual antibiotic";
                                                            break;
                                                        }

                                                    case var case19 when case19 == 2:
                                                        {
                                                            TempStr1 = "Susceptible infrequent";
                                                            break;
                                                        }

                                                    case var case20 when case20 == 3:
                                                        {
                                                            TempStr1 = "Non-susceptible infrequent";
                                                            break;
                                                        }
                                                }

                                                outputStream.WriteLine("Options, BacTrack:  " + TempStr1 + " = " + withBlock3.BacTrackUncommonPerct[i].ToString());
                                            }
                                        }   // END BACTRACK

                                        // TempStr5 and TempStr6 receive the text for the
                                        // duplicate-removal unit and the one-per-patient choice,
                                        // and they are combined on a single line below. The
                                        // EARS-Net choice writes the shared data-format name
                                        // instead of a literal label.
                                        switch (Globals.s_analysisOptions.AnalysisDuplicateUnit)
                                        {
                                            case var case21 when case21 == AnalysisOptions.AnalysisDuplicateUnitModes.ByIsolate:
                                                {
                                                    TempStr5 = "By isolate";
                                                    break;
                                                }

                                            case var case22 when case22 == AnalysisOptions.AnalysisDuplicateUnitModes.ByPatient:
                                                {
                                                    TempStr5 = "By patient";
                                                    break;
                                                }

                                            case var case23 when case23 == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype:
                                                {
                                                    TempStr5 = "By time interval or resistance phenotype";
                                                    break;
                                                }
                                        }
                                        switch (Globals.s_analysisOptions.OnePerPatientOption)
                                        {
                                            case var case24 when case24 == AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                                {
                                                    TempStr6 = "First isolate";
                                                    break;
                                                }

                                            case var case25 when case25 == AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                                {
                                                    TempStr6 = "First isolate with antibiotic results";
                                                    break;
                                                }

                                            case var case26 when case26 == AnalysisOptions.OnePerPatientOptions.AverageResultByAbx:
                                                {
                                                    TempStr6 = "Average result by antibiotic";
                                                    break;
                                                }

                                            case var case27 when case27 == AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx:
                                                {
                                                    TempStr6 = "Most resistant result by antibiotic";
                                                    break;
                                                }

                                            case var case28 when case28 == AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx:
                                                {
                                                    TempStr6 = "Most susceptible result by antibiotic";
                                                    break;
                                                }

                                            case var case29 when case29 == AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                                                {
                                                    TempStr6 = "One result for each interpretation by antibiotic";
                                                    break;
                                                }

                                            case var case30 when case30 == AnalysisOptions.OnePerPatientOptions.FirstIsolate_Adjusted:
                                                {
                                                    TempStr6 = "First isolate, adjusted";
                                                    break;
                                                }

                                            case var case31 when case31 == AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                                {
                                                    TempStr6 = DataFileFormats.EARSNetCAESAR;
                                                    break;
                                                }
                                        }
                                        // The unit line is omitted for the per-isolate mode and
                                        // written for the other modes, for example "By patient,
                                        // First isolate".
                                        if (Globals.s_analysisOptions.AnalysisDuplicateUnit != AnalysisOptions.AnalysisDuplicateUnitModes.ByIsolate)
                                        {
                                            SaveMacroExpertRuleParameter(outputStream, "One per patient, unit", TempStr5 + ", " + TempStr6);
                                        }
                                        // These settings go to the four-argument helper with both
                                        // the current and the default value already converted to
                                        // text. The interval lengths are converted with Math.Abs
                                        // on both sides, so a value and its negation produce
                                        // identical text.
                                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use time intervals", Globals.s_analysisOptions.EpisodeIntervalUse.ToString(), defaultAnalysisOptions.EpisodeIntervalUse.ToString());
                                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use previous isolate for intervals", Globals.s_analysisOptions.EpisodeIntervalPreviousUse.ToString(), defaultAnalysisOptions.EpisodeIntervalPreviousUse.ToString());
                                        SaveMacroExpertRuleParameter(outputStream, "One per patient, interval length with previous isolate", Math.Abs(Globals.s_analysisOptions.EpisodeIntervalPrevious).ToString(), Math.Abs(defaultAnalysisOptions.EpisodeIntervalPrevious).ToString());
                                        SaveMacroExpertRuleParameter(outputStream, "One per patient, interval length with first isolate", Math.Abs(Globals.s_analysisOptions.EpisodeIntervalFirst).ToString(), Math.Abs(defaultAnalysisOptions.EpisodeIntervalFirst).ToString());
                                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use resistance phenotypes", Globals.s_analysisOptions.PhenotypeDefinitionUse.ToString(), defaultAnalysisOptions.PhenotypeDefinitionUse.ToString());
                                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use major differences for phenotypes", Globals.s_analysisOptions.PhenotypeDifferencesMajorUse.ToString(), defaultAnalysisOptions.PhenotypeDifferencesMajorUse.ToString());
                                        SaveMacroExpertRuleParameter(outputStream, "One per patient, use all antibiotics for phenotypes", Globals.s_analysisOptions.PhenotypeAntibioticsAllUse.ToString(), defaultAnalysisOptions.PhenotypeAntibioticsAllUse.ToString());
                                        // Each antibiotic chosen for phenotype comparison is
                                        // written on its own line with its complete drug code.
                                        // This list is not compared with any default, so every
                                        // entry from slot 1 upward is always written.
                                        var loopTo2 = Microsoft.VisualBasic.Information.UBound(Globals.s_analysisOptions.ByPhenotypeAntibiotics, 1);
                                        for (int i = 1; i <= loopTo2; i++)
                                        {
                                            outputStream.WriteLine("One per patient, antibiotics for phenotypes = " + Globals.s_labDrugs[Globals.s_analysisOptions.ByPhenotypeAntibiotics[i]].DrugCodeComplete);
                                        }

                                        // This tempStrCluster belongs to the cluster-settings
                                        // block and is separate from the one used for the study
                                        // rows. Here it holds the parenthesized analysis-type
                                        // suffix.
                                        string tempStrCluster = string.Empty;
                                        // Only these scan methods show the retrospective,
                                        // prospective or simulated-prospective type, as "
                                        // (<resource text>)". For every other method the suffix is
                                        // empty.
                                        if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalPoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial)
                                        {
                                            switch (Globals.s_analysisClusterDetectionOptions.AnalysisType)
                                            {
                                                case ClusterAnalysisType.Retrospective:
                                                    {
                                                        tempStrCluster = TorroTec.Properties.Resources.NonTranslatedResources.Retrospective;
                                                        break;
                                                    }

                                                case ClusterAnalysisType.Prospective:
                                                    {
                                                        tempStrCluster = TorroTec.Properties.Resources.NonTranslatedResources.Prospective;
                                                        break;
                                                    }

                                                case ClusterAnalysisType.SimulatedProspective:
                                                    {
                                                        tempStrCluster = TorroTec.Properties.Resources.NonTranslatedResources.SimulatedProspective;
                                                        break;
                                                    }
                                            }

                                            tempStrCluster = $" ({tempStrCluster})";
                                        }
                                        else
                                        {
                                            tempStrCluster = string.Empty;
                                        }

                                        // The method line is written when either the method or the
                                        // analysis type differs from its default. It combines the
                                        // macro text for the method with the type suffix built
                                        // above.
                                        if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod != defaultAnalysisClusterDetectionOptions.AnalysisMethod | Globals.s_analysisClusterDetectionOptions.AnalysisType != defaultAnalysisClusterDetectionOptions.AnalysisType)
                                        {
                                            string methodText = ClusterDetectionAlgorithms.MapClusterAnalysisMethodToMacroText(Globals.s_analysisClusterDetectionOptions.AnalysisMethod);
                                            string theLine = $"Cluster alerts:  Analysis method = {methodText}{tempStrCluster}";
                                            outputStream.WriteLine(theLine);
                                        }
                                        // The time unit is compared as text, with null treated as
                                        // empty, and written through GetTimeIntervalText.
                                        if ((Globals.s_analysisClusterDetectionOptions.AnalysisTimeUnit ?? "") != (defaultAnalysisClusterDetectionOptions.AnalysisTimeUnit ?? ""))
                                        {
                                            outputStream.WriteLine("Cluster alerts:  Analysis time unit = " + GetTimeIntervalText(Globals.s_analysisClusterDetectionOptions.AnalysisTimeUnit));
                                        }

                                        // Start-date type 0 means the first isolate found, and 1
                                        // means an explicit date formatted by ToSaTScanString. Any
                                        // other type leaves TempStr2 at its initial empty string.
                                        if (Globals.s_analysisClusterDetectionOptions.StartDateType != defaultAnalysisClusterDetectionOptions.StartDateType)
                                        {
                                            switch (Globals.s_analysisClusterDetectionOptions.StartDateType)
                                            {
                                                case var case32 when case32 == 0:
                                                    {
                                                        TempStr2 = "First isolate found";
                                                        break;
                                                    }

                                                case var case33 when case33 == 1:
                                                    {
                                                        TempStr2 = Globals.s_analysisClusterDetectionOptions.StartDate.ToSaTScanString();
                                                        break;
                                                    }
                                            }
                                            outputStream.WriteLine("Cluster alerts:  Start date = " + TempStr2);
                                        }
                                        // The end date mirrors the start date: type 0 writes a
                                        // fixed phrase and type 1 writes the stored date in the
                                        // same format.
                                        if (Globals.s_analysisClusterDetectionOptions.EndDateType != defaultAnalysisClusterDetectionOptions.EndDateType)
                                        {
                                            switch (Globals.s_analysisClusterDetectionOptions.EndDateType)
                                            {
                                                case var case34 when case34 == 0:
                                                    {
                                                        TempStr3 = "Last isolate found";
                                                        break;
                                                    }

                                                case var case35 when case35 == 1:
                                                    {
                                                        TempStr3 = Globals.s_analysisClusterDetectionOptions.EndDate.ToSaTScanString();
                                                        break;
                                                    }
                                            }

                                            outputStream.WriteLine("Cluster alerts:  End date = " + TempStr3);
                                        }

                                        if (Globals.s_analysisClusterDetectionOptions.NumberOfBaselineDays != defaultAnalysisClusterDetectionOptions.NumberOfBaselineDays)
                                        {
                                            outputStream.WriteLine($"Cluster alerts:  Baseline days = {Globals.s_analysisClusterDetectionOptions.NumberOfBaselineDays}");
                                        }

                                        // Alert format, tables/graphs flags and the renamed units
                                        // file are written only for the cluster-alerts study,
                                        // because those settings belong to that study's output.
                                        if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                                        {
                                            ref var withBlock21 = ref Globals.Analysis.ClusterAlertsSelectedAnalyses;
                                            // The line is written only when at least one of the
                                            // three alert formats is off. The formats that are on
                                            // are joined with commas, so DailySignals and Isolates
                                            // on with Summary off gives "DailySignals,Isolates".
                                            // If all three are off, the text after the equals sign
                                            // is empty.
                                            if (withBlock21.DailySignals == false || withBlock21.Summary == false || withBlock21.Isolates == false)
                                            {
                                                var l = new List<string>();
                                                if (withBlock21.DailySignals)
                                                {
                                                    l.Add("DailySignals");
                                                }
                                                if (withBlock21.Summary)
                                                {
                                                    l.Add("Summary");
                                                }
                                                if (withBlock21.Isolates)
                                                    l.Add("Isolates");
                                                outputStream.WriteLine($"Cluster alerts:  Alert format = {string.Join(",", l)}");
                                            }

                                            ref var withBlock22 = ref Globals.Analysis;
                                            if (withBlock22.ClusterAlertsDetailsShowTables == false || withBlock22.ClusterAlertsDetailsShowGraphs == false || withBlock22.ClusterAlertsSummaryShowTables == false || withBlock22.ClusterAlertsSummaryShowGraphs == false)
                                            {
                                                // The four flags are joined in a fixed order:
                                                // details tables, details graphs, summary tables,
                                                // summary graphs. Each is written as True or False,
                                                // for example "True,False,True,True".
                                                string clusterAlertTablesAndGraphs = string.Join(",", new[] { withBlock22.ClusterAlertsDetailsShowTables, withBlock22.ClusterAlertsDetailsShowGraphs, withBlock22.ClusterAlertsSummaryShowTables, withBlock22.ClusterAlertsSummaryShowGraphs });
                                                outputStream.WriteLine($"Cluster alerts:  Alert Tables And Graphs = {clusterAlertTablesAndGraphs}");
                                            }
                                            // The renamed units file is written whenever it is
                                            // set, with no comparison against the default.
                                            if (!string.IsNullOrEmpty(Globals.s_analysisClusterDetectionOptions.RenamedUnitsFile))
                                            {
                                                string strRenamedUnitsFile = $"Cluster alerts:  Renamed units file = {Globals.s_analysisClusterDetectionOptions.RenamedUnitsFile}";
                                                outputStream.WriteLine(strRenamedUnitsFile);
                                            }
                                        }

                                        // Each scan parameter below is written only when it
                                        // differs from the default cluster options, using its own
                                        // key name after the "Cluster alerts, SaTScan:" prefix.
                                        if (Globals.s_analysisClusterDetectionOptions.MaxClusterLength != defaultAnalysisClusterDetectionOptions.MaxClusterLength)
                                        {
                                            outputStream.WriteLine("Cluster alerts, SaTScan:  MaxTemporalSize = " + Globals.s_analysisClusterDetectionOptions.MaxClusterLength.ToString());
                                        }
                                        if (Globals.s_analysisClusterDetectionOptions.ThresholdPvalue != defaultAnalysisClusterDetectionOptions.ThresholdPvalue)
                                        {
                                            outputStream.WriteLine("Cluster alerts, SaTScan:  PValueThreshold = " + Globals.s_analysisClusterDetectionOptions.ThresholdPvalue.ToString());
                                        }
                                        if (Globals.s_analysisClusterDetectionOptions.ThresholdRecurrenceInterval != defaultAnalysisClusterDetectionOptions.ThresholdRecurrenceInterval)
                                        {
                                            outputStream.WriteLine("Cluster alerts, SaTScan:  RecurrenceIntervalThreshold = " + Globals.s_analysisClusterDetectionOptions.ThresholdRecurrenceInterval.ToString());
                                        }
                                        if (Globals.s_analysisClusterDetectionOptions.NumMonteCarloSimulations != defaultAnalysisClusterDetectionOptions.NumMonteCarloSimulations)
                                        {
                                            outputStream.WriteLine("Cluster alerts, SaTScan:  MonteCarloSimulations = " + Globals.s_analysisClusterDetectionOptions.NumMonteCarloSimulations.ToString());
                                        }
                                        if (Globals.s_analysisClusterDetectionOptions.MinimumNumberOfCases != defaultAnalysisClusterDetectionOptions.MinimumNumberOfCases)
                                        {
                                            outputStream.WriteLine($"Cluster alerts, SaTScan: MinimumNumberOfCases = {Globals.s_analysisClusterDetectionOptions.MinimumNumberOfCases}");
                                        }
                                        if (Globals.s_analysisClusterDetectionOptions.MaxSpatialSizeInPopulationAtRisk != defaultAnalysisClusterDetectionOptions.MaxSpatialSizeInPopulationAtRisk)
                                        {
                                            outputStream.WriteLine($"Cluster alerts, SaTScan: MaxSpatialSizeInPopulationAtRisk = {Globals.s_analysisClusterDetectionOptions.MaxSpatialSizeInPopulationAtRisk}");
                                        }
                                        if (Globals.s_analysisClusterDetectionOptions.SpaceNeighborDistance != defaultAnalysisClusterDetectionOptions.SpaceNeighborDistance)
                                        {
                                            outputStream.WriteLine("Cluster alerts, SaTScan:  SpaceNeighborDistance = " + Globals.s_analysisClusterDetectionOptions.SpaceNeighborDistance.ToString());
                                        }
                                        // Three separate conditions can set the
                                        // AdditionalInformation flag. The first is a change of
                                        // geographic file type. The second is a type-1
                                        // latitude/longitude path plus name that differs from the
                                        // default. The third is a type-2 neighbours or
                                        // meta-locations path plus name that differs. So a type
                                        // left at its default still produces the line when its
                                        // file changed.
                                        bool AnalysisAdditionalInformation = false;
                                        if (Globals.s_analysisClusterDetectionOptions.GeoFileType != defaultAnalysisClusterDetectionOptions.GeoFileType)
                                        {
                                            AnalysisAdditionalInformation = true;
                                        }

                                        if (Globals.s_analysisClusterDetectionOptions.GeoFileType == 1 && Globals.s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFilePath + Globals.s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFileName != defaultAnalysisClusterDetectionOptions.GeoFileLatitudeLongitudeFilePath + defaultAnalysisClusterDetectionOptions.GeoFileLatitudeLongitudeFileName)
                                        {
                                            AnalysisAdditionalInformation = true;
                                        }

                                        if (Globals.s_analysisClusterDetectionOptions.GeoFileType == 2)
                                        {
                                            if (Globals.s_analysisClusterDetectionOptions.GeoFileNeighborsFilePath + Globals.s_analysisClusterDetectionOptions.GeoFileNeighborsFileName != defaultAnalysisClusterDetectionOptions.GeoFileNeighborsFilePath + defaultAnalysisClusterDetectionOptions.GeoFileNeighborsFileName | Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath + Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName != defaultAnalysisClusterDetectionOptions.GeoFileMetaLocationsFilePath + defaultAnalysisClusterDetectionOptions.GeoFileMetaLocationsFileName)
                                            {
                                                AnalysisAdditionalInformation = true;
                                            }
                                        }

                                        if (AnalysisAdditionalInformation)
                                        {
                                            outputStream.Write("Cluster alerts, SaTScan:  AdditionalInformation = ");
                                            // Type 0 writes "None", type 1 writes one
                                            // latitude/longitude file and type 2 writes a pair of
                                            // meta-group files. Other types leave the line started
                                            // but not ended.
                                            switch (Globals.s_analysisClusterDetectionOptions.GeoFileType)
                                            {
                                                case 0:
                                                    {
                                                        outputStream.WriteLine("None");
                                                        break;
                                                    }

                                                case 1:
                                                    {
                                                        TempStr7 = Globals.s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFilePath + Globals.s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFileName;
                                                        // A path containing a comma is wrapped in double
                                                        // quotes. This keeps the value unambiguous on a line
                                                        // that can also use ", " to separate values.
                                                        if (Microsoft.VisualBasic.Strings.InStr(TempStr7, ",", Microsoft.VisualBasic.Constants.vbBinaryCompare) > 0)
                                                        {
                                                            TempStr7 = "\"" + TempStr7 + "\"";
                                                        }

                                                        outputStream.WriteLine(" Latitude+Longitude (" + TempStr7 + ")");
                                                        break;
                                                    }

                                                case 2:
                                                    {
                                                        // IIf is a function call, so both of its branches
                                                        // are evaluated. Its object result is converted to
                                                        // text. A neighbours type of 0 writes "Automatic";
                                                        // any other type writes the folder and file name
                                                        // joined together.
                                                        TempStr7 = Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Globals.s_analysisClusterDetectionOptions.GeoFileNeighborsType == 0, "Automatic", Globals.s_analysisClusterDetectionOptions.GeoFileNeighborsFilePath + Globals.s_analysisClusterDetectionOptions.GeoFileNeighborsFileName));
                                                        if (Microsoft.VisualBasic.Strings.InStr(TempStr7, ",", Microsoft.VisualBasic.Constants.vbBinaryCompare) > 0)
                                                        {
                                                            TempStr7 = "\"" + TempStr7 + "\"";
                                                        }

                                                        TempStr8 = Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsType == 0, "Automatic", Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath + Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName));
                                                        if (Microsoft.VisualBasic.Strings.InStr(TempStr8, ",", Microsoft.VisualBasic.Constants.vbBinaryCompare) > 0)
                                                        {
                                                            TempStr8 = "\"" + TempStr8 + "\"";
                                                        }

                                                        // The neighbours text and the meta-locations text
                                                        // are separated by ", ", for example "Meta-groups
                                                        // (Automatic, Automatic)". This is why each part was
                                                        // quoted above if it contains a comma.
                                                        outputStream.WriteLine("Meta-groups (" + TempStr7 + ", " + TempStr8 + ")");
                                                        break;
                                                    }
                                            }
                                        }
                                    }

                                    // END CLUSTER
                                }

                                if (TheMacroSaveSelections.Organisms)
                                {
                                    // The organism list is copied into an array and passed to the
                                    // organisms helper, and then the grouping flag is passed
                                    // together with its default.
                                    var VarOrganisms = Globals.s_analysisOrganisms.ToArray();
                                    SaveMacroExpertRuleOrganisms(outputStream, VarOrganisms);
                                    SaveMacroExpertRuleParameter(outputStream, "Group organisms", Globals.Analysis.GroupOrganismsUser.ToString(), defaultAnalysis.GroupOrganismsUser.ToString());
                                }
                                if (TheMacroSaveSelections.Isolates)
                                {
                                    // Three analysis flags are copied into locals and passed by
                                    // value, together with the default analysis, to the criteria
                                    // helper, followed by the abridged drug criteria as a separate
                                    // array.
                                    AnalysisDataFiles = Globals.Analysis.ExcludeQC;
                                    AnalysisExcludeScreenOnly = Globals.Analysis.ExcludeScreening;
                                    AnalysisOrCriteria = Globals.Analysis.OrCriteria;
                                    var VarCriteria = Globals.s_criteria.ToArray();
                                    SaveMacroExpertRuleCriteria(outputStream, defaultAnalysis, VarCriteria, AnalysisDataFiles, AnalysisExcludeScreenOnly, AnalysisOrCriteria);
                                    var VarDrugCriteria = Globals.s_drugCriteriaAbridged.ToArray();
                                    SaveMacroExpertRuleDrugCriteriaAbridged(outputStream, VarDrugCriteria);
                                }
                                if (TheMacroSaveSelections.DataFiles)
                                {
                                    // The separate-files flag goes through the default-aware
                                    // helper. After it, every data file from slot 1 upward is
                                    // written, with no comparison against defaults.
                                    SaveMacroExpertRuleParameter(outputStream, "Separate Files", withBlock.SeparateFileUser.ToString(), defaultAnalysis.SeparateFileUser.ToString());
                                    int loopTo3 = Microsoft.VisualBasic.Information.UBound(Globals.s_analysisFiles, 1);
                                    for (int i = 1; i <= loopTo3; i++)
                                    {
                                        ref var withBlock4 = ref Globals.s_analysisFiles[i];
                                        // The folder is left out when it equals the current data
                                        // folder, with null treated as empty, so a file stored
                                        // there is written as "Data file = <name>" and any other
                                        // file with its full folder in front.
                                        outputStream.WriteLine($"Data file = {((withBlock4.FilePath ?? "") == (Globals.s_applicationDataPathCurrent ?? "") ? string.Empty : withBlock4.FilePath)}" + withBlock4.FileName);
                                    }
                                }

                                // The output section needs both the selection flag and an output
                                // mode that differs from the default. Output left at the default
                                // therefore writes no line at all.
                                if (TheMacroSaveSelections.Output && Globals.Analysis.OutputMode != defaultAnalysis.OutputMode)
                                {
                                    outputStream.Write("Output = ");
                                    // DHIS2 output writes its format line and then one line for
                                    // each DHIS2 option that is not empty. The file-name pattern
                                    // used for the other formats is not used here.
                                    if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == (DataFileFormats.DHIS2 ?? ""))
                                    {
                                        outputStream.WriteLine(DataFileFormats.DHIS2 + " File (unusued)");
                                        if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID))
                                        {
                                            outputStream.WriteLine($"DHIS2: Parent Organisation UID = {Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID}");
                                        }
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
                                        ref var withBlock5 = ref Globals.s_analysisExportFiles;
                                        switch (Globals.Analysis.OutputMode)
                                        {
                                            // Screen output is written as the single word
                                            // "Screen". Every other mode depends on the export
                                            // format.
                                            case OutputModes.Screen:
                                                {
                                                    outputStream.WriteLine("Screen");
                                                    break;
                                                }

                                            default:
                                                {
                                                    switch (Globals.s_analysisExportFiles.OutputFileFormat ?? "")
                                                    {
                                                        // A folder-type export writes "<format> Path (<first
                                                        // export path>)" and no file name.
                                                        case var case36 when case36 == (DataFileFormats.Folder ?? ""):
                                                            {
                                                                outputStream.Write($"{withBlock5.OutputFileFormat} Path ({withBlock5.FirstExportFilePath})");
                                                                break;
                                                            }

                                                        default:
                                                            {
                                                                outputStream.Write(withBlock5.OutputFileFormat + " File (");
                                                                // StrComp with text comparison ignores case. When
                                                                // the first export folder matches the current output
                                                                // folder, only the file name is kept; otherwise the
                                                                // folder and name are joined. IIf returns an object,
                                                                // so ConcatenateObject and ToString produce the
                                                                // final text.
                                                                TempStr1 = Conversions.ToString(Operators.ConcatenateObject(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Strings.StrComp(withBlock5.FirstExportFilePath, Globals.s_applicationOutputPathCurrent, Microsoft.VisualBasic.Constants.vbTextCompare) == 0, "", withBlock5.FirstExportFilePath), withBlock5.FirstExportFileName));
                                                                // A comma inside the file text leads to quoting,
                                                                // because a second file name may follow after ", "
                                                                // on the same line.
                                                                if (Microsoft.VisualBasic.Strings.InStr(TempStr1, ",", Microsoft.VisualBasic.Constants.vbBinaryCompare) > 0)
                                                                {
                                                                    TempStr1 = "\"" + TempStr1 + "\"";
                                                                }

                                                                outputStream.Write(TempStr1);
                                                                // The second export file is written only when
                                                                // exactly two export files are set. It follows the
                                                                // same folder-stripping and quoting rules as the
                                                                // first, and the closing parenthesis ends the line
                                                                // either way.
                                                                if (withBlock5.NumExportFiles == 2)
                                                                {
                                                                    TempStr1 = Conversions.ToString(Operators.ConcatenateObject(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Strings.StrComp(withBlock5.SecondExportFilePath, Globals.s_applicationOutputPathCurrent, Microsoft.VisualBasic.Constants.vbTextCompare) == 0, "", withBlock5.SecondExportFilePath), withBlock5.SecondExportFileName));
                                                                    if (Microsoft.VisualBasic.Strings.InStr(TempStr1, ",", Microsoft.VisualBasic.Constants.vbBinaryCompare) > 0)
                                                                    {
                                                                        TempStr1 = "\"" + TempStr1 + "\"";
                                                                    }

                                                                    outputStream.Write(", " + TempStr1);
                                                                }

                                                                outputStream.WriteLine(")");
                                                                break;
                                                            }
                                                    }

                                                    break;
                                                }
                                        }
                                    }
                                }

                                if (TheMacroSaveSelections.IsolateAlerts)
                                {
                                    {
                                        var withBlock7 = Globals.Analysis;
                                        // Each alert analysis flag is compared with the default
                                        // analysis and written only when it differs.
                                        if (withBlock7.LineListingIsolateAlerts != defaultAnalysis.LineListingIsolateAlerts)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Isolate listing = " + withBlock7.LineListingIsolateAlerts.ToString());
                                        }
                                        if (withBlock7.IsolateAlertListing != defaultAnalysis.IsolateAlertListing)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  BacTrack listing = " + withBlock7.IsolateAlertListing.ToString());
                                        }
                                        if (withBlock7.IsolateAlertSummary != defaultAnalysis.IsolateAlertSummary)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  BacTrack summary = " + withBlock7.IsolateAlertSummary.ToString());
                                        }
                                    }       // End of Alert analysis

                                    {
                                        // Every alert category flag is compared with the default
                                        // alert settings and written on its own "Isolate alerts:"
                                        // line only when it differs. Categories left at their
                                        // defaults therefore produce no output.
                                        var withBlock8 = Globals.s_analysisAlerts;
                                        if (withBlock8.ShowMicrobiologicalAlerts != defaultAnalysisAlerts.ShowMicrobiologicalAlerts)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Microbiological = " + withBlock8.ShowMicrobiologicalAlerts.ToString());
                                        }
                                        if (withBlock8.HighPriority != defaultAnalysisAlerts.HighPriority)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  High priority = " + withBlock8.HighPriority.ToString());
                                        }
                                        if (withBlock8.MediumPriority != defaultAnalysisAlerts.MediumPriority)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Medium priority = " + withBlock8.MediumPriority.ToString());
                                        }
                                        if (withBlock8.LowPriority != defaultAnalysisAlerts.LowPriority)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Low priority = " + withBlock8.LowPriority.ToString());
                                        }
                                        if (withBlock8.QualityControl != defaultAnalysisAlerts.QualityControl)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Quality control = " + withBlock8.QualityControl.ToString());
                                        }
                                        if (withBlock8.ImportantSpecies != defaultAnalysisAlerts.ImportantSpecies)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Important species = " + withBlock8.ImportantSpecies.ToString());
                                        }
                                        if (withBlock8.ImportantResistance != defaultAnalysisAlerts.ImportantResistance)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Important resistance = " + withBlock8.ImportantResistance.ToString());
                                        }
                                        if (withBlock8.SaveIsolate != defaultAnalysisAlerts.SaveIsolate)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Save isolate = " + withBlock8.SaveIsolate.ToString());
                                        }
                                        if (withBlock8.SendToReferenceLaboratory != defaultAnalysisAlerts.SendToReferenceLaboratory)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Send to reference laboratory = " + withBlock8.SendToReferenceLaboratory.ToString());
                                        }
                                        if (withBlock8.OtherAlert != defaultAnalysisAlerts.OtherAlert)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Other = " + withBlock8.OtherAlert.ToString());
                                        }
                                        if (withBlock8.InfectionControl != defaultAnalysisAlerts.InfectionControl)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Infection control = " + withBlock8.InfectionControl.ToString());
                                        }
                                        if (withBlock8.TherapyComment != defaultAnalysisAlerts.TherapyComment)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Therapy comment = " + withBlock8.TherapyComment.ToString());
                                        }
                                        if (withBlock8.ShowLowFrequencyAlerts != defaultAnalysisAlerts.ShowLowFrequencyAlerts)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Low frequency = " + withBlock8.ShowLowFrequencyAlerts.ToString());
                                        }
                                        if (withBlock8.ShowInvalidData != defaultAnalysisAlerts.ShowInvalidData)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Invalid data = " + withBlock8.ShowInvalidData.ToString());
                                        }
                                        if (withBlock8.UseIntrinsicResistanceRules != defaultAnalysisAlerts.UseIntrinsicResistanceRules)
                                        {
                                            outputStream.WriteLine("Isolate alerts:  Use intrinsic resistance rules = " + withBlock8.UseIntrinsicResistanceRules.ToString());
                                        }
                                    }       // End of Alert Options 
                                }
                            }

                            // End of macro
                            break;
                        }

                    case "SELECTIVE ANTIBIOTIC REPORTING RULES":
                        {
                            // The bracketed header marks the start of the selective-reporting
                            // section. The panel lines and the rules written by SaveExpertRules
                            // follow it.
                            outputStream.WriteLine("[Expert rules:  Selective antibiotic reporting]");
                            SelectiveAntibioticsDefault.Initialize();
                            // The loop bound comes from s_drugPanels, but the same index is used
                            // into s_profileNames and s_expertRulesAbxPanels, so both must be at
                            // least as long. Panels whose profile name is empty are skipped.
                            for (int i = 1, loopTo4 = Microsoft.VisualBasic.Information.UBound(Globals.s_drugPanels, 1); i <= loopTo4; i++)
                            {
                                if (!string.IsNullOrEmpty(Globals.s_profileNames[i]))
                                {
                                    ref var withBlock9 = ref Globals.s_expertRulesAbxPanels[i];
                                    // If any one of the three panel settings differs from the
                                    // initialized default, all three are written together, for
                                    // example "Second-line antibiotics = <name> (True, False, 2)".
                                    if (withBlock9.PrintSecondLineIfResistant != SelectiveAntibioticsDefault.PrintSecondLineIfResistant | withBlock9.PrintSecondLineIfFirstLineResistant != SelectiveAntibioticsDefault.PrintSecondLineIfFirstLineResistant | withBlock9.NumberOfFirstLineResistant != SelectiveAntibioticsDefault.NumberOfFirstLineResistant)
                                    {
                                        outputStream.WriteLine("Second-line antibiotics = " + Globals.s_profileNames[i] + " (" + withBlock9.PrintSecondLineIfResistant.ToString() + ", " + withBlock9.PrintSecondLineIfFirstLineResistant.ToString() + ", " + withBlock9.NumberOfFirstLineResistant.ToString() + ")");
                                    }
                                }
                            }

                            // The expert rules themselves are written after the panel lines. The
                            // save type is passed along so the helper can tell which rule section
                            // it is writing.
                            SaveExpertRules(outputStream, TheExpertRules, TheSaveType, defaultAnalysis);
                            break;
                        }

                    // End of Selective Antibiotic Reporting Rules
                    case "ANTIBIOTIC INTERPRETATION RULES":
                        {
                            outputStream.WriteLine("[Expert rules:  Modify antibiotic interpretations]");

                            // Unless the interpretation array holds exactly five rules, a fixed
                            // list of five lines is written, with the two ESBL rules marked
                            // inactive. Only a five-rule array is written from its own stored
                            // settings.
                            if (Microsoft.VisualBasic.Information.UBound(Globals.s_expertRulesAbxInterpretation, 1) != 5)
                            {
                                outputStream.WriteLine("Interpretation rule = MRS");
                                outputStream.WriteLine("Interpretation rule = ESBL-Confirmed (Inactive)");
                                outputStream.WriteLine("Interpretation rule = ESBL-AmpC-Probable (Inactive)");
                                outputStream.WriteLine("Interpretation rule = BLNAR-Hflu");
                                outputStream.WriteLine("Interpretation rule = Inducible-Clinda");
                            }
                            else
                            {
                                int loopTo5 = Microsoft.VisualBasic.Information.UBound(Globals.s_expertRulesAbxInterpretation, 1);
                                for (int i = 1; i <= loopTo5; i++)
                                {
                                    outputStream.Write("Interpretation rule = ");
                                    ref var withBlock10 = ref Globals.s_expertRulesAbxInterpretation[i];
                                    // A rule's label comes from its position alone, slot 1 to 5.
                                    // For example, a disabled rule in slot 3 writes
                                    // "Interpretation rule = ESBL-AmpC-Probable (Inactive)".
                                    switch (i)
                                    {
                                        case var case37 when case37 == 1:
                                            {
                                                outputStream.Write("MRS");
                                                break;
                                            }

                                        case var case38 when case38 == 2:
                                            {
                                                outputStream.Write("ESBL-Confirmed");
                                                break;
                                            }

                                        case var case39 when case39 == 3:
                                            {
                                                outputStream.Write("ESBL-AmpC-Probable");
                                                break;
                                            }

                                        case var case40 when case40 == 4:
                                            {
                                                outputStream.Write("BLNAR-Hflu");
                                                break;
                                            }

                                        case var case41 when case41 == 5:
                                            {
                                                outputStream.Write("Inducible-Clinda");
                                                break;
                                            }
                                    }

                                    if (!withBlock10.RuleEnabled)
                                    {
                                        outputStream.WriteLine(" (Inactive)");
                                    }
                                    else
                                    {
                                        outputStream.WriteLine();
                                    }
                                }       // End of For loop
                            }

                            break;
                        }

                    // End of modify expert rule Interpretations
                    case "ALERT RULES":
                        {
                            outputStream.WriteLine("[Expert rules:  Alerts]");
                            // With no predefined rule sets, the line reads "Expert rule sets =
                            // None" and no disabled-rule lines follow. SaveExpertRules still runs
                            // afterwards.
                            if (Microsoft.VisualBasic.Information.UBound(Globals.Laboratory.PredefinedExpertRuleSets, 1) == 0)
                            {
                                SaveMacroExpertRuleParameter(outputStream, "Expert rule sets", "None");
                            }
                            else
                            {
                                string strNames = string.Empty;
                                {
                                    var withBlock11 = Globals.Laboratory;
                                    int loopTo6 = Microsoft.VisualBasic.Information.UBound(withBlock11.PredefinedExpertRuleSets, 1);
                                    // The set names are joined with ", " and no separator after
                                    // the last, so two sets give "<set1>, <set2>".
                                    for (int i = 1; i <= loopTo6; i++)
                                    {
                                        strNames += withBlock11.PredefinedExpertRuleSets[i];
                                        if (i < Microsoft.VisualBasic.Information.UBound(withBlock11.PredefinedExpertRuleSets, 1))
                                        {
                                            strNames += ", ";
                                        }
                                    }

                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule sets", strNames);
                                    var loopTo7 = Microsoft.VisualBasic.Information.UBound(withBlock11.PredefinedExpertRuleSets, 1);
                                    // For each set in turn, every predefined rule is scanned, and
                                    // each disabled rule whose source matches that set name is
                                    // written with its short description. The output is therefore
                                    // grouped by set, in set order.
                                    for (int i = 1; i <= loopTo7; i++)
                                    {
                                        var loopTo8 = Microsoft.VisualBasic.Information.UBound(Globals.s_expertRulesPreDefined, 1);
                                        for (int j = 1; j <= loopTo8; j++)
                                        {
                                            ref var withBlock12 = ref Globals.s_expertRulesPreDefined[j];
                                            // The source and set name are compared as exact,
                                            // case-sensitive text, with null treated as empty.
                                            // Enabled rules are never written here.
                                            if ((withBlock12.RuleSource ?? "") == (Globals.Laboratory.PredefinedExpertRuleSets[i] ?? "") && !withBlock12.RuleEnabled)
                                            {
                                                SaveMacroExpertRuleParameter(outputStream, "Expert rule disabled (" + Globals.Laboratory.PredefinedExpertRuleSets[i] + ")", withBlock12.RuleDescriptionShort);
                                            }
                                        }

                                        strNames += withBlock11.PredefinedExpertRuleSets[i];
                                        if (i < Microsoft.VisualBasic.Information.UBound(withBlock11.PredefinedExpertRuleSets, 1))
                                        {
                                            strNames += ", ";
                                        }
                                    }
                                }
                            }

                            // The laboratory's own alert rules are written last, after the
                            // predefined-set lines, through the same helper that the
                            // selective-reporting branch uses.
                            SaveExpertRules(outputStream, TheExpertRules, TheSaveType, defaultAnalysis);
                            break;
                        }
                        // End of modify alert rules
                }
            }
        }
    }
}
