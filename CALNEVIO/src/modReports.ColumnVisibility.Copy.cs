/*
 * Works out, for one report column name, three visibility codes (screen, print and export) and
 * hands them back through ref parameters. Each call starts from defaults and then overrides them
 * by field name. Some columns are always hidden. Others are hidden only when the caller says they
 * hold no data. MIC and zone columns are hidden unless that kind of data was both found and is
 * being printed. The caller passes those data and print flags in, while the glass-export flag and
 * the study type are read from Globals.
 */
using System;
using System.Data.SQLite;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using W = TorroTec;

namespace CALNEVIO
{
    static partial class modReports
    {

        private static readonly StringBuilder s_spce = new StringBuilder();

        /// <summary>
        /// Possible values for the Visibility properties for Drugs and Fields
        /// </summary>
        public class ColumnVisibilities
        {
            public const string AlwaysExport = "EXPORT";
            public const string ExportWhenNotEmpty = "EXPORTABLE";
            public const string Fixed = "FIXED";
            public const string Hideable = "HIDABLE";
            public const string Hidden = "HIDDEN";
            public const string NeverExport = "NO_EXPORT";
            public const string NotFixed = "NOTFIXED";
            /// <summary>
            /// Used only as the print status of the CODE and DESCRIPT columns below.
            /// </summary>
            public const string NotFixedHideable = "NOTFIXED_HIDABLE";
        }

        /// <summary>
        /// Only TheScreenStatus, ThePrintStatus and TheExportStatus are written; every other ref
        /// parameter is only read. The switch matches TheFieldName case-sensitively, so names must
        /// arrive in upper case to hit a case label. The MIC_ and ZONE prefix tests in the default
        /// branch upper-case the first four characters, so "mic_2" still counts as a MIC column.
        /// </summary>
        public static void RisZoneMICOutputDisplay(ref string TheFieldName, ref bool IfColumnHasData, ref bool IfPrintingDisk, ref bool IfPrintingMIC, ref bool IfPrintintMICStats, ref bool IfDiskDataFound, ref bool IfMicDataFound, ref bool IfMicHalfDilutionsFound, ref string TheScreenStatus, ref string ThePrintStatus, ref string TheExportStatus)
        {

            // These defaults stay in force for any name no branch changes, for example ORGANISMS.
            TheScreenStatus = string.Empty;  //"FIXED", "NOTFIXED", or "HIDDEN"
            ThePrintStatus = "NOTFIXED";     //"FIXED", "NOTFIXED", "NOTFIXED_HIDABLE", or "HIDDEN"
            TheExportStatus = ColumnVisibilities.AlwaysExport;      //"EXPORT", "NO_EXPORT", or "EXPORTABLE"

            // While a glass export is running the method returns at once, leaving the defaults
            // (screen empty, print NOTFIXED, export EXPORT) whatever the field name.
            if (Globals.s_glassExportRunning)
                return;
            else if ((TheFieldName ?? "") == TorroTec.CommonFields.AnalysisOutput.MacroName.ToUpperInvariant())
            {
                // Only the macro name is upper-cased in this comparison, so a lower-case field
                // name does not match here and falls through to the switch.
                TheScreenStatus = ColumnVisibilities.Hidden;
                ThePrintStatus = ColumnVisibilities.Hidden;
                TheExportStatus = ColumnVisibilities.AlwaysExport;
            }
            else
                switch (TheFieldName ?? "")
                {
                    // Listed explicitly so these names skip the prefix tests in the default branch
                    // and keep the defaults.
                    case "ORGANISMS":
                    case "SITE_INF":
                        break;

                    case TorroTec.CommonFields.RIS.NumberTested:
                    case TorroTec.CommonFields.ResistanceProfiles.NumberResistant:
                    case "DILUTIONS":
                    case "METHODS":
                    case "ECOFF":
                    case "BREAKPOINT":
                        // Columns with data keep the defaults; empty ones are hidden everywhere
                        // and dropped from export.
                        if (!IfColumnHasData)
                        {
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }
                        break;

                    // Kept out of view but still exported.
                    case "ISOLATES":
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.AlwaysExport;
                        break;

                    // Hidden and never exported, regardless of data.
                    case TorroTec.CommonFields.Hidden.Laboratory:
                    case "FILENAME":
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.NeverExport;
                        break;

                    case "SORT_ORDER":
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.NeverExport;
                        break;

                    case "CODE1":
                    case "CODE2":
                    case "CODE3":
                    case "DESCRIPT1":
                    case "DESCRIPT2":
                    case "DESCRIPT3":
                        // Screen HIDABLE and export EXPORTABLE are set together, so these six
                        // columns differ from every other case.
                        TheScreenStatus = ColumnVisibilities.Hideable;
                        ThePrintStatus = ColumnVisibilities.NotFixedHideable; //NOTFIXED_HIDABLE
                        TheExportStatus = ColumnVisibilities.ExportWhenNotEmpty;
                        break;

                    case "DRUG_CODE":
                        // Screen status stays empty as in the defaults, while print is pinned to
                        // FIXED.
                        TheScreenStatus = string.Empty;
                        ThePrintStatus = ColumnVisibilities.Fixed; // "FIXED";
                        TheExportStatus = ColumnVisibilities.AlwaysExport; //"EXPORT"
                        break;

                    case "DRUG_NAME":
                        // Only the screen status changes; print stays NOTFIXED and export stays
                        // EXPORT.
                        TheScreenStatus = ColumnVisibilities.Fixed;
                        break;

                    case "DRUG_CODE1":
                        // Unlike DRUG_NUM and DRUG_NUM1 below, this column is still exported.
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.AlwaysExport;
                        break;

                    case "DRUG_NUM":
                    case "DRUG_NUM1":
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.NeverExport;
                        break;

                    case "CLASS":
                    case "SUBCLASS":
                    case TorroTec.CommonFields.RIS.WHO_AWaRe:
                        // for export and viewer 
                        TheScreenStatus = ColumnVisibilities.Hidden;
                        // All three of these are exported even though screen and print hide them.
                        ThePrintStatus = ColumnVisibilities.Hidden;
                        TheExportStatus = ColumnVisibilities.AlwaysExport;
                        break;

                    case "PERC_RES":
                    case "PERC_INT":
                    case "PERC_SUSC":
                    case "PERC_UNK":
                    case "PERC_NS":
                    case "NUM_SDD":
                    case "PERC_SDD":
                    case "PERC_RESX":
                    case "PERC_INTX":
                    case "PERC_SUSCX":
                    case "PERC_SDDX":
                    case "NUM_SDDX":
                    case "NUM_RESX":
                    case "NUM_INTX":
                    case "NUM_SUSC":
                    case "NUM_SUSCX":
                    case "NUM_INT":
                    case "NUM_NS":
                    case "NUM_UNK":
                    case "PERC_NSX":
                    case "PERC_NWT":
                    case "PERC_WT":
                    case "PERC_WTX":
                    case "PERC_NWTX":
                    case "NUM_NSX":
                    case "NUM_NWT":
                    case "NUM_WT":
                    case "NUM_WTX":
                    case "NUM_NWTX":
                    case "RES_CI":
                    case "SUSC_CI":
                    case "HOST":
                    case "BP_TYPE":
                        // The same empty-column rule as the NumberTested group. For example, with
                        // IfColumnHasData false, PERC_RES ends as HIDDEN, HIDDEN, NO_EXPORT.
                        if (!IfColumnHasData)
                        {
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }
                        break;

                    case "NUM_QUANT":
                        // This test looks only at the print modes, not at whether data was found.
                        // If either disk or MIC printing is on, the column keeps the defaults.
                        if (!(IfPrintingDisk || IfPrintingMIC))
                        {
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }
                        break;

                    case "MIC50":
                    case "MIC90":
                    case "GEOM_MEAN":
                    case "MIC_RANGE":
                        // Both flags are required here. MIC data found but MIC stats not printed
                        // still hides MIC50, MIC90, GEOM_MEAN and MIC_RANGE.
                        if (!(IfMicDataFound && IfPrintintMICStats))
                        {
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }
                        break;

                    default:
                        // Reached only by names no case label matched, so MIC50 and MIC_RANGE
                        // never get here even though they start with "MIC".
                        if (W.String_Ext.NullSafeUpperInvariant(Strings.Left(TheFieldName, 4)) == "MIC_")
                        {
                            // The non-short-circuit & gives the same result as && here because
                            // both operands are plain bools.
                            if (!(IfMicDataFound & IfPrintingMIC))
                            {
                                TheScreenStatus = ColumnVisibilities.Hidden;
                                ThePrintStatus = ColumnVisibilities.Hidden;
                                TheExportStatus = ColumnVisibilities.NeverExport;
                            }
                            else if (IfMicHalfDilutionsFound == false)
                            {
                                // Strings.Mid is 1-based, so position 5 is the text after "MIC_".
                                // For example, "MIC_1_5" yields "1_5" and "MIC__0015" yields
                                // "_0015". When no half dilutions were found, columns whose suffix
                                // is in this list are hidden.
                                switch (Strings.Mid(TheFieldName, 5) ?? "")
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
                                    case "3":
                                    case "6":
                                    case "12":
                                    case "24":
                                    case "48":
                                    case "96":
                                    case "192":
                                    case "384":
                                    case "768":
                                    case "1_5":
                                        TheScreenStatus = ColumnVisibilities.Hidden;
                                        ThePrintStatus = ColumnVisibilities.Hidden;
                                        TheExportStatus = ColumnVisibilities.NeverExport;
                                        break;

                                    default:
                                        // Any other MIC suffix keeps the defaults once MIC data is
                                        // found and MIC printing is on.
                                        break;
                                }
                            }
                        }
                        else if (W.String_Ext.NullSafeUpperInvariant(Strings.Left(TheFieldName, 4)) == "ZONE")
                        {
                            // Zone columns need disk data found and disk printing both on. With
                            // data but no disk printing, they are still hidden.
                            if (!(IfDiskDataFound && IfPrintingDisk))
                            {
                                TheScreenStatus = ColumnVisibilities.Hidden;
                                ThePrintStatus = ColumnVisibilities.Hidden;
                                TheExportStatus = ColumnVisibilities.NeverExport;
                            }
                        }
                        else if (Globals.Analysis.Study == AnalysisStudyTypes.RIS && (IfPrintingMIC | IfPrintingDisk))
                        {
                            // For a name that is neither MIC_ nor ZONE, an RIS study with MIC or
                            // disk printing on hides the column and drops it from export. In any
                            // other study or print mode it keeps the defaults.
                            TheScreenStatus = ColumnVisibilities.Hidden;
                            ThePrintStatus = ColumnVisibilities.Hidden;
                            TheExportStatus = ColumnVisibilities.NeverExport;
                        }
                        break;
                }

        }

    }
}
