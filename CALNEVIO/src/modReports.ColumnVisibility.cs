/*
 * Decides, for one report column at a time, whether it shows on screen, on the printout and in the
 * export, by setting three status strings from the column's field name and from flags saying
 * whether the column has data, whether zone or MIC results were found and whether disk, MIC or MIC
 * statistics output is requested. The caller passes the field name and flags by ref and reads back
 * the three status strings, which hold ColumnVisibilities constants or an empty screen status.
 * RisZoneMICOutputDisplay first writes defaults, then a nested switch overwrites them. Named
 * fields get fixed rules, count and percentage columns are hidden when empty, and MIC_ and ZONE
 * columns follow prefix rules. Unmatched names keep the defaults unless an RIS study is printing
 * MIC or disk results, which hides them.
 */
using System;
using System.Linq;
using TorroTec;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    /// <summary>
    /// Holds the visibility constants and the column rule method; no state is kept between calls,
    /// so decisions for different columns are independent.
    /// </summary>
    internal static partial class modReports
    {
        private static readonly System.Text.StringBuilder s_spce = new System.Text.StringBuilder();
        /// <summary>
        /// Defines the visibility state of a column    
        /// </summary>
        public class ColumnVisibilities
        {
            /// <summary>
            /// Column can never be hidden
            /// </summary>
            public const string AlwaysExport = "EXPORT";

            /// <summary>
            /// Column will only export if it contains data
            /// </summary>
            public const string ExportWhenNotEmpty = "EXPORTABLE";

            /// <summary>
            /// Column is visible, no special attributes
            /// </summary>
            public const string Fixed = "FIXED";

            /// <summary>
            /// Column can be hidden due to empty content
            /// </summary>
            public const string Hideable = "HIDABLE";

            /// <summary>
            /// Set visibility to hidden
            /// </summary>
            public const string Hidden = "HIDDEN";

            /// <summary>
            /// Column is not exported
            /// </summary>
            public const string NeverExport = "NO_EXPORT";

            /// <summary>
            /// Column cannot be removed
            /// </summary>
            public const string NotFixed = "NOTFIXED";

            /// <summary>
            /// Column can be hidden due to screen sort and to empty content
            /// </summary>
            public const string NotFixedHideable = "NOTFIXED_HIDABLE";
        }

        #region Export Helpers

        /// <summary>
        /// Only TheScreenStatus, ThePrintStatus and TheExportStatus are written; the other ref
        /// parameters are read as inputs and left unchanged. Every path either returns right after
        /// setting statuses or breaks out of the switch, so the last values assigned are what the
        /// caller sees.
        /// </summary>
        public static void RisZoneMICOutputDisplay(ref string TheFieldName, ref bool IfColumnHasData, ref bool IfPrintingDisk, ref bool IfPrintingMIC, ref bool IfPrintintMICStats, ref bool IfDiskDataFound, ref bool IfMicDataFound, ref bool IfMicHalfDilutionsFound, ref string TheScreenStatus, ref string ThePrintStatus, ref string TheExportStatus)
        {
            // Defaults for any field that no branch changes: empty screen status, NotFixed print
            // and AlwaysExport, so an unknown column stays visible and exported unless the
            // fallback rule at the end hides it.
            TheScreenStatus = string.Empty;
            ThePrintStatus = ColumnVisibilities.NotFixed;
            TheExportStatus = ColumnVisibilities.AlwaysExport;

            // While the global export flag is set, every column keeps the defaults above and none
            // of the rules below apply.
            if (Globals.s_glassExportRunning) return;
            // A null field name is treated as empty and reaches the default branch. Cases are
            // tried in order, so if a CommonFields value used in a when guard equals a literal
            // name listed earlier, the earlier case wins; matching here is case-sensitive.
            switch (TheFieldName ?? "")
            {
                // Organism and site columns keep the defaults: visible on screen, printed and
                // exported.
                case "ORGANISMS":
                case "SITE_INF":
                    {
                        return;
                    }

                // The macro name is upper-cased before comparing, so it matches only an upper-case
                // field name. Macro name and isolate columns are hidden on screen and print but
                // still exported.
                case var macroName when macroName == (CommonFields.AnalysisOutput.MacroName.ToUpperInvariant() ?? ""):
                case "ISOLATES":
                    {
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.AlwaysExport;
                        return;
                    }

                case "SORT_ORDER":          // created as another sort category - hidden, no print, no export
                case "DRUG_NUM":            // used in other reports as horizontal - always hide but never export since we have DRIUGCODENDISPLAY for identifier
                case "DRUG_NUM1":           // used in other reports as horizontal - always hide but never export since we have DRUGCODEDISPLAY for identifier
                    {
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.NeverExport;
                        return;
                    }

                // Laboratory and file name columns are dropped from screen, print and export
                // entirely.
                case var laboratory when laboratory == (CommonFields.Hidden.Laboratory ?? ""):
                case "FILENAME":
                    {
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.NeverExport;
                        return;
                    }


                // The drug code is pinned on the printout with Fixed, while the screen status
                // stays empty as in the defaults.
                case "DRUG_CODE":
                    {
                        TheScreenStatus = string.Empty;
                        ThePrintStatus = ColumnVisibilities.Fixed;
                        TheExportStatus = ColumnVisibilities.AlwaysExport;
                        return;
                    }
                // Only the screen status changes; print keeps NotFixed and export keeps
                // AlwaysExport from the defaults.
                case "DRUG_NAME":
                    {
                        TheScreenStatus = ColumnVisibilities.Fixed;

                        return;
                    }
                case "DILUTIONS":
                case "BREAKPOINT": // identical to break point
                case "METHODS":
                case "ECOFF":
                case var numberTested when numberTested == (CommonFields.RIS.NumberTested ?? ""):
                    {
                        // With data these columns keep the defaults; an empty one is hidden
                        // everywhere and left out of the export.
                        if (!IfColumnHasData)
                        {
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }
                        return;
                    }
                // Hidden from view but always exported, the same treatment as the macro name
                // column.
                case "DRUG_CODE1":
                    {
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.AlwaysExport;
                        return;
                    }
                // Count, percentage and interval columns follow the same empty-column rule as the
                // block above: defaults when they hold data, removed from screen, print and export
                // when empty.
                case "PERC_SUSCX":  // used in other reports
                case "PERC_RES":
                case "PERC_RESX":
                case "PERC_INT":
                case "PERC_INTX":
                case "PERC_SDD":
                case "PERC_SDDX":
                case "PERC_SUSC":
                case "PERC_WT":
                case "PERC_WTX":
                case "PERC_NWT":
                case "PERC_NWTX":
                case "PERC_NS":
                case "PERC_NSX":
                case "PERC_UNK":
                case var numberResistant when numberResistant == (CommonFields.ResistanceProfiles.NumberResistant ?? ""): // used too, not just ris
                case "NUM_SUSCX":  // used in other reports
                case "NUM_RESX":    // used in other reports
                case "NUM_NWT":     // used in other reports
                case "NUM_SUSC":    
                case "NUM_WT":      // used in other reports
                case "NUM_WTX":     // used in other reports
                case "NUM_NWTX":    // used in other reports
                case "NUM_INT":     // used in other reports
                case "NUM_INTX":    // used in other reports
                case "NUM_NS":      // used in other reports
                case "NUM_NSX":     // used in other reports
                case "NUM_UNK":     // used in other reports
                case "RES_CI":  // used in other reports
                case "SUSC_CI":  // used in other reports
                case "HOST":  // contained in other reports, but empty for RIS so hide
                case "BP_TYPE":
                case "NUM_SDD":
                case "NUM_SDDX":
                    {
                        if (!IfColumnHasData)
                        {
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }
                        return;
                    }
                // Class, subclass and AWaRe columns are never shown or printed but always
                // exported, whether or not they hold data.
                case "CLASS":
                case "SUBCLASS":
                case var aware when aware == (CommonFields.RIS.WHO_AWaRe ?? ""):
                    {
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.AlwaysExport;
                        return;
                    }
                case "NUM_QUANT":
                    {
                        // Kept with defaults when either disk or MIC printing is on; with both off
                        // the column is removed everywhere. IfColumnHasData is not consulted.
                        if (!(IfPrintingDisk || IfPrintingMIC)) // 2022 SEP 27 - this is a legacy report field, it does not come from MACRO, don't need to do before drastic change analysis
                        {
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }

                        return;
                    }
                case "MIC50":
                case "MIC90":
                case "GEOM_MEAN":
                case "MIC_RANGE":
                    {
                        // MIC summary columns stay only when MIC data was found and
                        // IfPrintintMICStats is true. For example, IfMicDataFound true with
                        // IfPrintintMICStats false hides them, and IfMicDataFound false hides them
                        // whatever the statistics flag says.
                        if (IfMicDataFound == true)
                        {
                            if (IfPrintintMICStats == false)
                            {
                                TheScreenStatus = ColumnVisibilities.Hidden;
                                ThePrintStatus = ColumnVisibilities.Hidden;
                                TheExportStatus = ColumnVisibilities.NeverExport;
                            }
                        }
                        else
                        {
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }

                        return;
                    }
                default:
                    {
                        // This inner switch compares the field name as passed, case-sensitively.
                        switch (TheFieldName)
                        {
                            case "CODE1":
                            case "CODE2":
                            case "CODE3":
                            case "DESCRIPT1":
                            case "DESCRIPT2":
                            case "DESCRIPT3":
                                {
                                    // These columns get conditional statuses without checking
                                    // IfColumnHasData, so whether an empty one is hidden or
                                    // exported is left to whatever reads Hideable,
                                    // NotFixedHideable and ExportWhenNotEmpty.
                                    TheScreenStatus = ColumnVisibilities.Hideable;
                                    ThePrintStatus = ColumnVisibilities.NotFixedHideable;
                                    TheExportStatus = ColumnVisibilities.ExportWhenNotEmpty;
                                    return;
                                }
                            default:
                                {
                                    // Upper-casing the first four characters makes the MIC_ and
                                    // ZONE prefix tests case-insensitive, unlike the switches
                                    // above; for example a field named mic_12 yields MIC_.
                                    // Strings.Left returns the whole name when it is shorter than
                                    // four characters, so a name such as ABC falls to the default
                                    // case.
                                    string with_1 = (Microsoft.VisualBasic.Strings.Left(TheFieldName, 4).NullSafeUpperInvariant() ?? "");
                                    switch (with_1 ?? "")
                                    {
                                        // A MIC_ column is hidden everywhere unless MIC data was
                                        // found and MIC printing is on. With both true and
                                        // IfMicHalfDilutionsFound also true, every MIC_ column
                                        // keeps the defaults; with it false, only columns whose
                                        // suffix appears in the two lists below are hidden.
                                        case "MIC_":  // Range for specific drug
                                            {
                                                // 12/11/2014 The mic reasoning has become very convoluted, but for export,
                                                // A field should show up in the export when the column data is not empty
                                                if (IfMicDataFound && IfPrintingMIC) // has either applicable data or first or last mic/zone for drugs where they are all empty
                                                {
                                                    // The empty statement changes nothing, so every MIC_
                                                    // column stays visible, printed and exported with
                                                    // the defaults.
                                                    if (IfMicHalfDilutionsFound) // used for D/S and more importantly for PRINTING accessible
                                                        ; // fields that have no data should be hidden on the print
                                                    else
                                                    {
                                                        // Strings.Mid is 1-based, so position 5 is the first
                                                        // character after the MIC_ prefix: MIC_12 gives 12,
                                                        // and a name with a second underscore such as
                                                        // MIC__003 gives _003. The suffixes hold only digits
                                                        // and underscores, so using the name without
                                                        // upper-casing does not affect the match.
                                                        switch (Microsoft.VisualBasic.Strings.Mid(TheFieldName, 5) ?? "")
                                                        {
                                                            case "_0015":
                                                            case "_003":
                                                            case "_006":
                                                            case "_012":
                                                            case "_023":
                                                            case "_047":
                                                            case "_094":
                                                            case "_19":
                                                            case "_38":
                                                            case "_75":
                                                            case "1_5":
                                                                {
                                                                    TheScreenStatus = ColumnVisibilities.Hidden;
                                                                    ThePrintStatus = ColumnVisibilities.Hidden;
                                                                    TheExportStatus = ColumnVisibilities.NeverExport;
                                                                    return;
                                                                }
                                                        }

                                                        // A suffix in this second list is hidden the same
                                                        // way. Matches must be exact: MIC_12 is hidden,
                                                        // while MIC_4 and MIC_120 match neither list and
                                                        // keep the defaults.
                                                        switch (Microsoft.VisualBasic.Strings.Mid(TheFieldName, 5) ?? "")
                                                        {
                                                            case "3":
                                                            case "6":
                                                            case "12":
                                                            case "24":
                                                            case "48":
                                                            case "96":
                                                            case "192":
                                                            case "384":
                                                            case "768":
                                                                {
                                                                    TheScreenStatus = ColumnVisibilities.Hidden;
                                                                    ThePrintStatus = ColumnVisibilities.Hidden;
                                                                    TheExportStatus = ColumnVisibilities.NeverExport;

                                                                    return;
                                                                }
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    // Without MIC data, or with MIC printing off, every
                                                    // MIC_ column is hidden and not exported.
                                                    TheScreenStatus = ColumnVisibilities.Hidden;
                                                    ThePrintStatus = ColumnVisibilities.Hidden;
                                                    TheExportStatus = ColumnVisibilities.NeverExport;

                                                }

                                                break;
                                            }

                                        // The ZONE prefix needs no underscore, so any name
                                        // starting with those four letters, in any case, lands
                                        // here. Such a column keeps the defaults only when disk
                                        // data was found and disk printing is on; otherwise it is
                                        // hidden everywhere.
                                        case "ZONE":
                                            {
                                                if (IfDiskDataFound == true)
                                                {
                                                    if (IfPrintingDisk == true)
                                                        ; // export needed
                                                    else
                                                    {
                                                        TheScreenStatus = ColumnVisibilities.Hidden;
                                                        ThePrintStatus = ColumnVisibilities.Hidden;
                                                        TheExportStatus = ColumnVisibilities.NeverExport;

                                                    }
                                                }
                                                else
                                                {
                                                    TheScreenStatus = ColumnVisibilities.Hidden;
                                                    ThePrintStatus = ColumnVisibilities.Hidden;
                                                    TheExportStatus = ColumnVisibilities.NeverExport;

                                                }

                                                break;
                                            }

                                        // Any remaining field is hidden everywhere in an RIS study
                                        // when MIC or disk printing is on, so that output carries
                                        // only the columns matched above; in other studies, or
                                        // with both print flags off, it keeps the defaults.
                                        default:
                                            {
                                                if (Globals.Analysis.Study == AnalysisStudyTypes.RIS) // means one or both of the two export formats had been selected
                                                {
                                                    if ((IfPrintingMIC || IfPrintingDisk))
                                                    {
                                                        TheScreenStatus = ColumnVisibilities.Hidden;
                                                        ThePrintStatus = ColumnVisibilities.Hidden;
                                                        TheExportStatus = ColumnVisibilities.NeverExport;
                                                    }
                                                }

                                                break;
                                            }
                                    }

                                    break;
                                }
                        }

                        // Breaking out here ends the method; the statuses assigned in the branch
                        // above, or the defaults, are what the caller reads back.
                        break;
                    }
            }
        }

        #endregion
    }
}
