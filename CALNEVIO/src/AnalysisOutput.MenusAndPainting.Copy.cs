/*
 * Two menu handlers pass straight to the save routines. Two cell-painting handlers shade the
 * output grid: one marks cells red when their text is listed in RedCellValues, and the other
 * colors zone and MIC result cells by susceptibility interpretation. Both handlers return at once
 * for header cells and for any cell whose style already has a back color. The first handler to
 * assign a color to a cell therefore fixes it, and later repaints do no work. The static colors,
 * column-name patterns and excluded codes are shared by the coloring logic, and the private
 * structs at the end are plain value records.
 */
#region Using directives

using Microsoft.VisualBasic.FileIO;
using Microsoft.VisualBasic;
using System.Data.SQLite;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using System.Linq;
using System;
using System.Collections.Generic;
using TorroTec;
using DocumentFormat.OpenXml;
using System.Runtime.Serialization.Formatters.Binary;
using TorroTec.TorroTec_Resources;

#endregion

namespace CALNEVIO
{
    partial class AnalysisOutput : FormTemplate
    {
        /// <summary>
        /// Only forwards to SaveTableToFile, so all prompting and writing happens there.
        /// </summary>
        private void MnuSaveTable_Click(object sender, EventArgs e)
        {
            SaveTableToFile();
        }

        /// <summary>
        /// Only forwards to SaveGraphToFile.
        /// </summary>
        private void MnuSaveGraph_Click(object sender, EventArgs e)
        {
            SaveGraphToFile();
        }


        #region Color schemes

        // Interpretive reading colors
        private static CultureInfo DefaultUICulture { get; set; } = new CultureInfo("en-US");
        /// <summary>
        /// Each RIS style below sets these colors for both BackColor and SelectionBackColor, so a
        /// selected cell keeps its interpretation color, with TextColor as the foreground.
        /// </summary>
        private static Color ResistantColor { get; set; } = Color.LightPink;
        private static Color IntermediateColor { get; set; } = Color.LightGoldenrodYellow;
        private static Color SusceptibleColor { get; set; } = Color.LightGreen;
        /// <summary>
        /// A custom green paler than SusceptibleColor, so dose-dependent cells stay apart from
        /// plain susceptible ones.
        /// </summary>
        private static Color SusceptibleDoseDependentColor { get; set; } = Color.FromArgb(180, 255, 180);
        private static Color WildTypeColor { get; set; } = Color.LightBlue;
        private static Color NonWildTypeColor { get; set; } = Color.LightSalmon;
        /// <summary>
        /// Gray marks a result cell that holds no real result: its column type doesn't match the
        /// drug's test type, or its value lies outside the DILUTIONS range.
        /// </summary>
        private static Color UntestedColor { get; set; } = Color.LightGray;
        private static Color TextColor { get; set; } = Color.Black;

        // RIS_ColorCells regular expressions for identifying CALNEVIO field names, and a list of drug codes to exclude
        private static Regex ZoneFieldRegex { get; set; } = new Regex("^ZONE(_|__)\\d+$");
        /// <summary>
        /// Both patterns are anchored, so only whole names such as ZONE_21, MIC_8, MIC__004,
        /// MIC_L_001, MIC_G64 or MIC_1_5 match. RIS_ColorCells turns each suffix form into a
        /// number.
        /// </summary>
        private static Regex MicFieldRegex { get; set; } = new Regex("^MIC(_|_L_|__|_G|_1_)\\d+$");

        /// <summary>
        /// Rows whose DRUG_CODE is in this set are never shaded by RIS_ColorCells. The default
        /// comparer makes lookups exact and case-sensitive, and an equal duplicate constant would
        /// simply not be added.
        /// </summary>
        private static HashSet<string> ExcludedCodes { get; set; } =
            new HashSet<string>
            {
                { CommonFields.Microbiology.ESBL },
                { CommonFields.Microbiology.BetaLactamase },
                { DrugClassCodes.AMCYCL_Aminocyclitols },
                { DrugClassCodes.AMINO_Aminoglycosides },
                { DrugClassCodes.BL_BetaLactams },
                { DrugClassCodes.CARB_Carbapenems },
                { DrugClassCodes.CEPH2_CephalosporinII },
                { DrugClassCodes.CEPH3_CephalosporinIII },
                { DrugClassCodes.CEPH4_CephalosporinIV },
                { DrugClassCodes.FQ_Fluoroquinolones },
                { DrugClassCodes.MACRO_Macrolides },
                { DrugClassCodes.POLY_Polymyxins },
                { DrugClassCodes.SULF_Sulfonamides },
                { DrugClassCodes.TETRA_Tetracyclines },
            };

        #endregion




        /// <summary>
        /// PaintCellsRed: Colors bacterial infection alerts and BacTrack cells red
        /// </summary>
        private void IsolateAlertsAndBacTrack_PaintCellsRed(object s, DataGridViewCellPaintingEventArgs e)
        {
            // A negative row or column index means a header cell, which is never colored.
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
            {
                // The grid field is cast to DataGridView each time it is used, and the cell is
                // read through the row and column indexes of the paint event.
                var cell = ((DataGridView)dataGrid).Rows[e.RowIndex].Cells[e.ColumnIndex];
                // Any color already assigned, by this handler, by RIS_ColorCells or by an earlier
                // paint, is left as it is.
                if (!(cell.Style.BackColor.IsEmpty))
                    return;

                // A null cell value gives null text, which the null-safe helper turns into
                // empty text; other values keep their text form.
                var value = DatabaseHelper.NullSafeString(cell.Value?.ToString());
                // The whole cell text must equal an entry of RedCellValues; partial matches are
                // not colored.
                if (!(string.IsNullOrEmpty(value)) && RedCellValues.Contains(value))
                {
                    // The new style sets only the back color, so selection and text colors still
                    // come from the grid's inherited defaults, unlike the RIS styles.
                    if(cell.Style.BackColor != Color.Red)
                    cell.Style = new DataGridViewCellStyle() { BackColor = Color.Red };
                }
            }
        }

        /// <summary>
        /// Shades one result cell by interpretation. Header and already-colored cells are skipped
        /// first, then non-result columns and excluded drug codes. The test type is taken from the
        /// drug code and the cell's value from its column name. The value is checked against the
        /// dilution range, and finally the BP_TYPE cell picks the rule: intrinsic resistance, ECOFF
        /// or breakpoints.
        /// </summary>
        private void RIS_ColorCells(object s, DataGridViewCellPaintingEventArgs e)
        {
            // Header cells are skipped, as in the red-cell handler.
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
            {
                // Check cell value; return immediately if a color has already been assigned (e.g., if PaintCellsRed was called earlier).
                var cell = ((DataGridView)dataGrid).Rows[e.RowIndex].Cells[e.ColumnIndex];
                if (!(cell.Style.BackColor.IsEmpty))
                    return;

                // To identify result cells, check the current column name against the patterns for zone or MIC fields.
                var colName = ((DataGridView)dataGrid).Columns[e.ColumnIndex].Name;
                // Columns that are not zone or MIC columns keep the default color.
                if (ZoneFieldRegex.IsMatch(colName) || MicFieldRegex.IsMatch(colName))
                {
                    // Check drug code: If the code is one of the drug class aggregates or the term "beta-lactamase," skip this cell.
                    var drugCode = DatabaseHelper.NullSafeString(((DataGridView)dataGrid).Rows[e.RowIndex].Cells["DRUG_CODE"].Value);
                    // Matching is by exact drug code text, so aggregate and beta-lactamase rows
                    // stay uncolored.
                    if (ExcludedCodes.Contains(drugCode))
                        return;

                    // Skip cell if the drug code has only three characters
                    if (drugCode.Length == 3)
                        return;

                    // Check test type (disk diffusion vs dilution); return immediately if the test type doesn't have a result in this column
                    var testType = drugCode[5];
                    // Because && binds tighter than ||, this reads (disk test and not a zone
                    // column) or (M or E test and not a MIC column). The test letter is the
                    // character at index 5 of the drug code. Example: a D drug painted in column
                    // MIC_4 turns gray. Letters other than D, M or E pass on to the MIC parsing
                    // below.
                    if (testType == 'D' && !ZoneFieldRegex.IsMatch(colName) ||
                        (testType == 'M' || testType == 'E') && !MicFieldRegex.IsMatch(colName))
                    {
                        // Gray marks a column that cannot hold this drug's kind of result.
                        // Returning here means no breakpoint is evaluated.
                        cell.Style = new DataGridViewCellStyle() { BackColor = UntestedColor, SelectionBackColor = UntestedColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                        return;
                    }

                    // Get BP_TYPE (e.g., "EUCAST" or "CLSI")
                    var bpType = DatabaseHelper.NullSafeString(((DataGridView)dataGrid).Rows[e.RowIndex].Cells["BP_TYPE"].Value);

                    // Get the value of the result (e.g., 21 or 0.004, depending on the column type)
                    Decimal result;
                    // The column name gives the value the cell stands for: ZONE_21 gives 21,
                    // MIC_G64 gives 64, MIC__004 gives 0.004 and MIC_8 gives 8. MIC_L_001 and
                    // MIC_1_5 must be handled before the general branches, which would read them
                    // as 1 and 5 from the digits after the last underscore.
                    if (testType == 'D')
                        result = Decimal.Parse(colName.Substring(colName.LastIndexOf("_") + 1), CultureInfo.InvariantCulture);
                    else if (colName == "MIC_L_001")
                        result = 0.001m;
                    else if (colName.StartsWith("MIC_G"))
                        result = Decimal.Parse(colName.Substring("MIC_G".Length));
                    else if (colName == "MIC_1_5")
                        result = 1.5m;
                    else if (colName.Contains("__"))
                        result = Decimal.Parse("0." + colName.Substring(colName.LastIndexOf("_") + 1), CultureInfo.InvariantCulture);
                    else 
                        result = Decimal.Parse(colName.Substring(colName.LastIndexOf("_") + 1), CultureInfo.InvariantCulture);

                    // Check the result against the range indicated in the DILUTIONS column. If this drug was excluded due to
                    // a tube dilution decision rule applied by CALNEVIO, the result will be outside the dilution range.
                    string dilutions = DatabaseHelper.NullSafeString(((DataGridView)dataGrid).Rows[e.RowIndex].Cells["DILUTIONS"].Value);
                    // The dilution range applies only to non-disk tests, and an empty DILUTIONS
                    // value skips the check completely.
                    if (testType != 'D')
                    {
                        if (!string.IsNullOrEmpty(dilutions))
                        {
                            Decimal min, max;
                            // A text such as 0.25-32 gives min 0.25 and max 32, and a single value
                            // such as 8 gives min = max = 8.
                            if (dilutions.Contains("-"))
                            {
                                var dilutionRange = dilutions.Split('-');
                                // The range bounds are parsed with the invariant culture. A lower
                                // bound written with a leading minus sign would split into the
                                // wrong parts.
                                min = Decimal.Parse(dilutionRange[0], CultureInfo.InvariantCulture);
                                max = Decimal.Parse(dilutionRange[1], CultureInfo.InvariantCulture);
                            }
                            else
                                min = max = Decimal.Parse(dilutions, CultureInfo.InvariantCulture);

                            // Example: with range 0.25-32, column MIC_64 gives 64, which is above
                            // 32, so the cell turns gray and no interpretation is shown.
                            if (result < min || result > max)
                            {
                                cell.Style = new DataGridViewCellStyle() { BackColor = UntestedColor, SelectionBackColor = UntestedColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                return;
                            }
                        }
                    }

                    // Check the other fields to determine whether the cell meets a resistance, intermediate/susceptible dose dependent,
                    // wild-type/non-wild-type, or susceptible breakpoint.

                    switch (bpType)
                    {
                        // Intrinsic resistance colors every in-range result cell as resistant,
                        // whatever its value.
                        case "Intrinsic":
                            {
                                cell.Style = new DataGridViewCellStyle() { BackColor = ResistantColor, SelectionBackColor = ResistantColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                break;
                            }

                        // The cutoff is the third space-separated token of the ECOFF cell, parsed
                        // with the current culture. For disks a larger zone is wild type, and for
                        // MICs a smaller value is. Example: ECOFF 16 and zone 18 give wild type;
                        // ECOFF 0.25 and MIC 0.5 give non-wild type.
                        case "ECOFF":
                            {
                                // Wild type and non-wild-type should be colored, but all others (including "None") should be left default
                                Decimal eCOFF = Decimal.Parse(DatabaseHelper.NullSafeString(((DataGridView)dataGrid).Rows[e.RowIndex].Cells["ECOFF"].Value).Split(' ')[2]);
                                if (testType == 'D')
                                {
                                    if (result >= eCOFF)
                                    {
                                        cell.Style = new DataGridViewCellStyle() { BackColor = WildTypeColor, SelectionBackColor = WildTypeColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        break;
                                    }
                                    else
                                    {
                                        cell.Style = new DataGridViewCellStyle() { BackColor = NonWildTypeColor, SelectionBackColor = NonWildTypeColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        break;
                                    }

                                }
                                else
                                {
                                    if (result <= eCOFF)
                                    {
                                        cell.Style = new DataGridViewCellStyle() { BackColor = WildTypeColor, SelectionBackColor = WildTypeColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        break;
                                    }
                                    else
                                    {
                                        cell.Style = new DataGridViewCellStyle() { BackColor = NonWildTypeColor, SelectionBackColor = NonWildTypeColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        break;
                                    }

                                }

                            }

                        // Every other BP_TYPE value, including an empty one, is read from the
                        // breakpoint text in the BREAKPOINT column.
                        default:
                            {
                                // Check whether the user selected one of the default breakpoint sets.
                                var bp = DatabaseHelper.NullSafeString(((DataGridView)dataGrid).Rows[e.RowIndex].Cells["BREAKPOINT"].Value);
                                // An empty breakpoint, or the parenthesized localized None text,
                                // leaves the cell at its default color.
                                if (string.IsNullOrWhiteSpace(bp) || bp == $"({TorroTec.TorroTec_Resources.Resources.None})")
                                    return;

                                // Set a flag to capture whether the default interpretation indicates SDD (if shown)
                                var sddBreakpointFlag = bp.Contains("SDD");
                                // This becomes true when the susceptible threshold in the text is
                                // itself given as an SDD threshold. Only then is a result at or
                                // beyond that threshold shown as SDD rather than susceptible.
                                var sddZoneUsedFlag = false;

                                // Do the computations
                                Decimal R_gtThan, S_ltThan;
                                // Three disk forms are read. "S >= 21" gives S 21 and R 20. "SDD
                                // >= 21" gives the same and sets the SDD flag. A range such as
                                // "15-20", with an optional "SDD = " prefix, gives R 14 and S 21,
                                // so zones 15 to 20 fall in the middle band.
                                if (testType == 'D')
                                {
                                    if (bp.StartsWith("S >= "))
                                    {
                                        S_ltThan = Decimal.Parse(bp.Replace("S >= ", string.Empty));
                                        R_gtThan = S_ltThan - Decimal.One;
                                    }
                                    else if (bp.StartsWith("SDD >= "))
                                    {
                                        sddZoneUsedFlag = true;
                                        S_ltThan = Decimal.Parse(bp.Replace("SDD >= ", string.Empty));
                                        R_gtThan = S_ltThan - Decimal.One;
                                    }
                                    else
                                    {
                                        bp = bp.Replace("SDD = ", string.Empty);
                                        var zones = bp.Split('-');
                                        R_gtThan = Decimal.Parse(zones[0].Trim()) - Decimal.One;
                                        S_ltThan = Decimal.Parse(zones[1].Trim()) + Decimal.One;
                                    }

                                    // Resistance is tested first. With the single-threshold forms
                                    // R is S minus one, so every whole-number zone is either
                                    // resistant or at or above S.
                                    if (result <= R_gtThan)
                                    {
                                        cell.Style = new DataGridViewCellStyle() { BackColor = ResistantColor, SelectionBackColor = ResistantColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                    }
                                    else if (result >= S_ltThan)
                                    {
                                        // The non-short-circuit & gives the same result as && here
                                        // because both operands are plain bools.
                                        if (sddBreakpointFlag & sddZoneUsedFlag)
                                        {
                                            cell.Style = new DataGridViewCellStyle() { BackColor = SusceptibleDoseDependentColor, SelectionBackColor = SusceptibleDoseDependentColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        }
                                        else
                                        {
                                            cell.Style = new DataGridViewCellStyle() { BackColor = SusceptibleColor, SelectionBackColor = SusceptibleColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        }
                                    }
                                    else
                                    {
                                        // A value between the thresholds is SDD when the
                                        // breakpoint text mentions SDD anywhere, and intermediate
                                        // otherwise.
                                        if (sddBreakpointFlag)
                                        {
                                            cell.Style = new DataGridViewCellStyle() { BackColor = SusceptibleDoseDependentColor, SelectionBackColor = SusceptibleDoseDependentColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        }
                                        else
                                        {
                                            cell.Style = new DataGridViewCellStyle() { BackColor = IntermediateColor, SelectionBackColor = IntermediateColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        }
                                    }
                                }
                                else
                                {
                                    // R is the number after the last "R >=", and S is the text
                                    // before it with the S <=, SDD <= and (SDD) markers removed.
                                    // Example: "S <= 2 R >= 8" gives S 2 and R 8, so MIC 1 is
                                    // susceptible, 4 falls between and 8 is resistant.
                                    Decimal R_andHigher;
                                    if (bp.Contains("R >="))
                                    {
                                        R_andHigher = Decimal.Parse(bp.Substring(bp.LastIndexOf("R >=") + "R >=".Length).Trim());
                                        sddZoneUsedFlag = bp.Contains("SDD <=");
                                        S_ltThan = Decimal.Parse(bp.Substring(0, bp.LastIndexOf("R >=")).Replace("S <=", string.Empty).Replace("SDD <=", string.Empty).Replace("(SDD)", string.Empty).Trim());
                                        // When R is exactly twice S, as in S <= 2 R >= 4, R
                                        // becomes S + 0.00001. Every value above S then counts as
                                        // resistant, including a column such as MIC_3.
                                        if (R_andHigher == S_ltThan * 2)
                                            R_andHigher = S_ltThan + (Decimal)0.00001;
                                    }
                                    else
                                    {
                                        // With no R threshold, -1 marks its absence, and the test
                                        // below then treats every value above S as resistant.
                                        S_ltThan = Decimal.Parse(bp.Replace("S <=", string.Empty).Trim());
                                        R_andHigher = -1;
                                    }

                                    // The susceptible test comes first, so a value at or below S
                                    // is never resistant, even if it also reaches R.
                                    if (result <= S_ltThan)
                                    {
                                        if (sddBreakpointFlag & sddZoneUsedFlag)
                                        {
                                            cell.Style = new DataGridViewCellStyle() { BackColor = SusceptibleDoseDependentColor, SelectionBackColor = SusceptibleDoseDependentColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        }
                                        else
                                        {
                                            cell.Style = new DataGridViewCellStyle() { BackColor = SusceptibleColor, SelectionBackColor = SusceptibleColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        }
                                    }
                                    else if (R_andHigher == -1 || result >= R_andHigher)
                                    {
                                        cell.Style = new DataGridViewCellStyle() { BackColor = ResistantColor, SelectionBackColor = ResistantColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                    }
                                    else
                                    {
                                        if (sddBreakpointFlag)
                                        {
                                            cell.Style = new DataGridViewCellStyle() { BackColor = SusceptibleDoseDependentColor, SelectionBackColor = SusceptibleDoseDependentColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        }
                                        else
                                        {
                                            cell.Style = new DataGridViewCellStyle() { BackColor = IntermediateColor, SelectionBackColor = IntermediateColor, ForeColor = TextColor, SelectionForeColor = TextColor };
                                        }
                                    }
                                }
                                // This break ends the default case once exactly one style has been
                                // assigned or skipped.
                                break;
                            }
                    }



                }
            }
        }

        /// <summary>
        /// A plain value struct of four counts and start indexes; assigning it copies all fields.
        /// </summary>
        private struct PageDetails
        {
            public int columns;
            public int rows;
            public int startCol;
            public int startRow;
        }

        /// <summary>
        /// Holds two widths as a pair. Being a struct, changing a copy leaves the stored value
        /// unchanged.
        /// </summary>
        private struct Type_ColumnWidths
        {
            public int OriginalWidth;
            public int NewWidth;
        }

        //Declare your cluster date range details
        private struct Type_ClusterDates
        {
            /// <summary>
            /// The arrays are references, so copies of this struct share the same arrays, and they
            /// are null until assigned.
            /// </summary>
            public DateTime[] StartDate;
            public DateTime[] EndDate;
        }

        /// <summary>
        /// One record of names, codes, counts, float rates and confidence bounds. The strings
        /// default to null and the numbers to zero until set.
        /// </summary>
        private struct Type_RisStats
        {
            public string DrugNum;
            public string BreakpointDrugNumber;
            public string DrugCode;
            public string DrugName;
            public string Code1;
            public string Code2;
            public string CodesCombined;
            public string Description1;
            public string Description2;
            public string DescriptionsCombined;
            public int NumTested;
            public int NumQuantTested;
            public float RR;
            public float II;
            public float SSDD;
            public float SS;
            public float Unk;
            public float NonSusc;
            public float ResLowerCI;
            public float ResUpperCI;
            public float SuscLowerCI;
            public float SuscUpperCI;
        }

        /// <summary>
        /// Every array field is null in a default instance, and copies of the struct share the same
        /// arrays.
        /// </summary>
        private struct Type_RisSummary
        {
            public string Organism;
            public string Code1;
            public string Code2;
            public string CodesCombined;
            public string Description1;
            public string Description2;
            public string DescriptionsCombined;
            public int NumTestedTotal;
            public string[] DrugTested;
            public float[] Susceptible;
            public float[] Resistant;
            public float[] NonSusceptible;
            public float[] NonResistant;
            public float[] Intermediate;
            public float[] SusceptibleDoseDependent;
            public float[] WildType;
            public float[] NonWildType;
            public int[] NumTestedByDrug;
        }

        /// <summary>
        /// ColumnCode and ColumnData are null until assigned, and copying the struct copies the
        /// array references, not the contents.
        /// </summary>
        private struct Type_LineListSummary
        {
            public int NumTestedTotal;
            public string RowCode1;
            public string RowCode2;
            public string RowCode3;
            public string RowCodesCombined;
            public string RowDescription1;
            public string RowDescription2;
            public string RowDescription3;
            public string RowDescriptionsCombined;
            public string[] ColumnCode;
            public int[] ColumnData;
        }
    }
}
