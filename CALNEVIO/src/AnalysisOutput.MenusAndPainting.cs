/*
 * Handles the results window's menu actions and paints its result grid. The print-table item
 * builds a fresh PrintDocument wired to page, begin and end handlers, while graph printing and
 * saving go to other helpers. Two cell-painting handlers each give a cell a background once. One
 * marks values found in RedCellValues red. The other reads the row's DRUG_CODE, BP_TYPE,
 * DILUTIONS, ECOFF and BREAKPOINT cells to colour each zone or MIC column by interpretation. Both
 * leave any cell that already has a background, so the first style assigned to a cell stays.
 */
using AMRIE.Library;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;

namespace CALNEVIO
{
	internal partial class AnalysisOutput : FormTemplate
	{

		private void MnuPrintTable_Click(System.Object sender, System.EventArgs e)
		{
			// A new PrintDocument is made on every click, so each print run carries exactly one
			// set of handlers; PD_BeginPrint and PD_PrintPage do the layout.
			_printDocument = new PrintDocument();
			_printDocument.PrintPage += PD_PrintPage;
			_printDocument.BeginPrint += PD_BeginPrint;
			// The completion handler is attached only outside batch mode, so batch runs print
			// without it.
			if (!Globals.s_batchMode)
			{
				_printDocument.EndPrint += PrintLibrary.PrintCompleted_EventHandler;
			}
			_printDocument.Print();
		}

		private void MnuPrintGraph_Click(System.Object sender, System.EventArgs e)
		{
			GraphicalOutput.Printing.Print(true);
		}

		private void MnuSaveTable_Click(System.Object sender, System.EventArgs e)
		{
			SaveTableToFile();
		}

		private void MnuSaveGraph_Click(System.Object sender, System.EventArgs e)
		{
			SaveGraphToFile();
		}

		/// <summary>
		/// Paint handler for alert grids: a cell whose text appears in RedCellValues gets a red
		/// background the first time it is painted.
		/// </summary>
		private void IsolateAlertsAndBacTrack_PaintCellsRed(object s, DataGridViewCellPaintingEventArgs e)
		{
			// Header cells arrive with a row or column index of -1 and are skipped.
			if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
			{
				DataGridViewCell cell = dataGrid.Rows[e.RowIndex].Cells[e.ColumnIndex];

				// A cell that already has a background keeps it, so the check below runs once per
				// cell and never overwrites a style set elsewhere.
				if (!cell.Style.BackColor.IsEmpty)
				{
					return;
				}

				var cellValue = DatabaseHelper.NullSafeString(cell.Value?.ToString());

				if (!string.IsNullOrEmpty(cellValue) && RedCellValues.Contains(cellValue) && cell.Style.BackColor != Color.Red)
				{
					// Assigning a whole new style object replaces any other style settings the
					// cell had.
					cell.Style = new DataGridViewCellStyle { BackColor = Color.Red };
				}
			}
		}
		private static CultureInfo DefaultUICulture { get; set; } = new CultureInfo("en-US");
		private static Color ResistantColor { get; set; } = Color.LightPink;
		private static Color IntermediateColor { get; set; } = Color.LightGoldenrodYellow;
		private static Color SusceptibleColor { get; set; } = Color.LightGreen;
		/// <summary>
		/// A lighter green than SusceptibleColor, used for susceptible-dose-dependent readings.
		/// </summary>
		private static Color SusceptibleDoseDependentColor { get; set; } = Color.FromArgb(180, 255, 180);
		private static Color WildTypeColor { get; set; } = Color.LightBlue;
		private static Color NonWildTypeColor { get; set; } = Color.LightSalmon;
		private static Color UntestedColor { get; set; } = Color.LightGray;
		private static Color TextColor { get; set; } = Color.Black;
		/// <summary>
		/// Matches whole column names such as ZONE_20 or ZONE__6, which RIS_ColorCells treats as
		/// disk zone columns.
		/// </summary>
		private static Regex ZoneFieldRegex { get; set; } = new Regex(@"^ZONE(_|__)\d+$");
		/// <summary>
		/// Matches MIC column names with the prefix MIC_, MIC_L_, MIC__, MIC_G or MIC_1_ followed
		/// by digits; the prefix decides how the concentration is read from the name.
		/// </summary>
		private static Regex MicFieldRegex { get; set; } = new Regex(@"^MIC(_|_L_|__|_G|_1_)\d+$");
		/// <summary>
		/// Rows whose DRUG_CODE is in this set are never coloured.
		/// </summary>
		private static HashSet<string> ExcludedCodes { get; set; } = new HashSet<string>
		{
			CommonFields.Microbiology.ESBL,
			CommonFields.Microbiology.BetaLactamase,
			DrugClassCodes.AMCYCL_Aminocyclitols,
			DrugClassCodes.AMINO_Aminoglycosides,
			DrugClassCodes.BL_BetaLactams,
			DrugClassCodes.CARB_Carbapenems,
			DrugClassCodes.CEPH2_CephalosporinII,
			DrugClassCodes.CEPH3_CephalosporinIII,
			DrugClassCodes.CEPH4_CephalosporinIV,
			DrugClassCodes.FQ_Fluoroquinolones,
			DrugClassCodes.MACRO_Macrolides,
			DrugClassCodes.POLY_Polymyxins,
			DrugClassCodes.SULF_Sulfonamides,
			DrugClassCodes.TETRA_Tetracyclines,
		};
		/// <summary>
		/// Paint handler that colours a zone or MIC cell by comparing the concentration taken from
		/// its column name with the breakpoints in its row; columns matching neither pattern are
		/// left alone.
		/// </summary>
		private void RIS_ColorCells(object sender, DataGridViewCellPaintingEventArgs e)
		{
			if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
			{
				DataGridViewCell cell = dataGrid.Rows[e.RowIndex].Cells[e.ColumnIndex];

				// Once a style is set, later repaints return here, so the parsing below runs only
				// on a cell's first paint.
				if (!cell.Style.BackColor.IsEmpty)
				{
					return;
				}

				string fieldName = dataGrid.Columns[e.ColumnIndex].Name;

				if (ZoneFieldRegex.IsMatch(fieldName) || MicFieldRegex.IsMatch(fieldName))
				{
					string drugCode = DatabaseHelper.NullSafeString(dataGrid.Rows[e.RowIndex].Cells["DRUG_CODE"].Value);

					if (ExcludedCodes.Contains(drugCode))
					{
						return;
					}

					// Three-character drug codes are left uncoloured.
					if (drugCode.Length == 3)
					{
						return;
					}

					// The sixth character gives the test method: D for disk, M or E for MIC-style
					// tests.
					string testMethod = Conversions.ToString(drugCode[5]);

					// && binds tighter than ||, so this greys a disk drug in a MIC column or an M
					// or E drug in a zone column, where no reading applies.
					if (testMethod == "D" && !ZoneFieldRegex.IsMatch(fieldName) || (testMethod == "M" || testMethod == "E") && !MicFieldRegex.IsMatch(fieldName))
					{
						cell.Style = new DataGridViewCellStyle { BackColor = UntestedColor, SelectionBackColor = UntestedColor, ForeColor = TextColor, SelectionForeColor = TextColor };
						return;
					}

					string bpType = DatabaseHelper.NullSafeString(dataGrid.Rows[e.RowIndex].Cells["BP_TYPE"].Value);

					decimal drugConcentration;

					// Column name to concentration: ZONE_20 gives 20, MIC_L_001 gives 0.001,
					// MIC_G256 gives 256, MIC_1_5 gives 1.5, MIC__25 gives 0.25 because a double
					// underscore adds a leading decimal point, and MIC_8 gives 8.
					if (testMethod == "D")
					{
						drugConcentration = decimal.Parse(fieldName.Substring(fieldName.LastIndexOf("_") + 1), CultureInfo.InvariantCulture);
					}
					else if (fieldName == "MIC_L_001")
					{
						drugConcentration = 0.001m;
					}
					else if (fieldName.StartsWith("MIC_G"))
					{
						drugConcentration = decimal.Parse(fieldName.Substring(5));
					}
					else if (fieldName == "MIC_1_5")
					{
						drugConcentration = 1.5m;
					}
					else if (fieldName.Contains("__"))
					{
						drugConcentration = decimal.Parse("0."+ fieldName.Substring(fieldName.LastIndexOf("_") + 1), CultureInfo.InvariantCulture);
					}
					else
					{
						drugConcentration = decimal.Parse(fieldName.Substring(fieldName.LastIndexOf("_") + 1), CultureInfo.InvariantCulture);
					}
					
					decimal dilutionMin, dilutionMax;
					// DILUTIONS holds the tested MIC range as min-max or a single value; for
					// 0.25-32, MIC_64 lies above 32 and is greyed, while MIC_16 goes on to be
					// interpreted.
					string diluteValue = DatabaseHelper.NullSafeString(dataGrid.Rows[e.RowIndex].Cells["DILUTIONS"].Value);

					// Disk columns and rows with no dilution range skip the range check.
					if (testMethod != "D" && !string.IsNullOrEmpty(diluteValue))
					{
						if (diluteValue.Contains("-"))
						{
							string[] concentrations = diluteValue.Split('-');
							dilutionMin = decimal.Parse(concentrations[0], CultureInfo.InvariantCulture);
							dilutionMax = decimal.Parse(concentrations[1], CultureInfo.InvariantCulture);
						}
						else
						{
							dilutionMin = decimal.Parse(diluteValue, CultureInfo.InvariantCulture);
							dilutionMax = dilutionMin;
						}

						if ((drugConcentration < dilutionMin) || (drugConcentration > dilutionMax))
						{
							cell.Style = new DataGridViewCellStyle { BackColor = UntestedColor, SelectionBackColor = UntestedColor, ForeColor = TextColor, SelectionForeColor = TextColor };
							return;
						}
					}
					// The breakpoint type picks the rule: Intrinsic, ECOFF, or parsing the
					// BREAKPOINT text for everything else.
					string bpResult = bpType ?? "";

					switch (bpResult)
					{
						// Intrinsic resistance colours every reading resistant, whatever the
						// concentration.
						case "Intrinsic":
							cell.Style = new DataGridViewCellStyle { BackColor = ResistantColor, SelectionBackColor = ResistantColor, ForeColor = TextColor, SelectionForeColor = TextColor };
							break;

						case "ECOFF":
							string ecoffStr = DatabaseHelper.NullSafeString(dataGrid.Rows[e.RowIndex].Cells["ECOFF"].Value);
							// The cutoff is the third space-separated token of the ECOFF text, so
							// a value like WT <= 4 yields 4.
							decimal ecoff = decimal.Parse(ecoffStr.Split(' ')[2]);

							// For MIC a value at or below the cutoff is wild type; for disks the
							// comparison reverses, and a zone at or above the cutoff is wild type.
							if (testMethod != "D")
							{
								if (drugConcentration <= ecoff)
								{
									cell.Style = new DataGridViewCellStyle { BackColor = WildTypeColor, SelectionBackColor = WildTypeColor, ForeColor = TextColor, SelectionForeColor = TextColor };
								}
								else
								{
									cell.Style = new DataGridViewCellStyle { BackColor = NonWildTypeColor, SelectionBackColor = NonWildTypeColor, ForeColor = TextColor, SelectionForeColor = TextColor };
								}
							}
							else
							{
								if (drugConcentration >= ecoff)
								{
									cell.Style = new DataGridViewCellStyle { BackColor = WildTypeColor, SelectionBackColor = WildTypeColor, ForeColor = TextColor, SelectionForeColor = TextColor };
								}
								else
								{
									cell.Style = new DataGridViewCellStyle { BackColor = NonWildTypeColor, SelectionBackColor = NonWildTypeColor, ForeColor = TextColor, SelectionForeColor = TextColor };
								}
							}
							break;

						default:
							string breakpoints = DatabaseHelper.NullSafeString(dataGrid.Rows[e.RowIndex].Cells["BREAKPOINT"].Value);

							// Rows with no breakpoint, or with the localized None text in
							// parentheses, stay uncoloured.
							if (string.IsNullOrWhiteSpace(breakpoints) || (breakpoints ?? "") == string.Format("({0})", TorroTec.TorroTec_Resources.Resources.None))
							{
								return;
							}

							// hasSDD notes an SDD category anywhere in the text; isSSDD is set
							// only when the susceptible-side breakpoint itself is labelled SDD.
							bool hasSDD = breakpoints.Contains("SDD");
							bool isSSDD = false;
							decimal s, r;
							string[] bp;

							if (testMethod == "D")
							{
								// A lone S >= breakpoint has no intermediate band: S >= 20 gives r
								// = 20 and s = 19, so zone 19 is resistant and 20 susceptible.
								if (breakpoints.StartsWith("S >= "))
								{
									r = decimal.Parse(breakpoints.Replace("S >= ", string.Empty));
									s = r - 1;
								}
								else if (breakpoints.StartsWith("SDD >= "))
								{
									isSSDD = true;
									r = decimal.Parse(breakpoints.Replace("SDD >= ", string.Empty));
									s = r - 1;
								}
								else
								{
									// Otherwise the text is an intermediate range: 14 - 16 gives s
									// = 13 and r = 17, so zones up to 13 are resistant, 17 and up
									// susceptible, and 14 to 16 intermediate, or SDD when the text
									// mentions SDD.
									breakpoints = breakpoints.Replace("SDD = ", string.Empty);
									bp = breakpoints.Split('-');
									s = decimal.Parse(bp[0].Trim()) - 1;
									r = decimal.Parse(bp[1].Trim()) + 1;
								}

								if (drugConcentration <= s)
								{
									cell.Style = new DataGridViewCellStyle { BackColor = ResistantColor, SelectionBackColor = ResistantColor, ForeColor = TextColor, SelectionForeColor = TextColor };
								}
								else if (drugConcentration >= r)
								{
									// The top band is shown as SDD only when the susceptible
									// breakpoint itself was SDD.
									if (hasSDD & isSSDD)
									{
										cell.Style = new DataGridViewCellStyle { BackColor = SusceptibleDoseDependentColor, SelectionBackColor = SusceptibleDoseDependentColor, ForeColor = TextColor, SelectionForeColor = TextColor };
									}
									else
									{
										cell.Style = new DataGridViewCellStyle { BackColor = SusceptibleColor, SelectionBackColor = SusceptibleColor, ForeColor = TextColor, SelectionForeColor = TextColor };
									}
								}
								else
								{
									if (hasSDD)
									{
										cell.Style = new DataGridViewCellStyle { BackColor = SusceptibleDoseDependentColor, SelectionBackColor = SusceptibleDoseDependentColor, ForeColor = TextColor, SelectionForeColor = TextColor };
									}
									else
									{
										cell.Style = new DataGridViewCellStyle { BackColor = IntermediateColor, SelectionBackColor = IntermediateColor, ForeColor = TextColor, SelectionForeColor = TextColor };
									}
								}
							}
							else
							{
								decimal R, S;

								// R comes from after the last R >= and S from the text before it
								// with the S, SDD and (SDD) labels stripped; S <= 2 R >= 8 gives S
								// = 2 and R = 8.
								if (breakpoints.Contains("R >="))
								{
									string RValue = breakpoints.Substring(breakpoints.LastIndexOf("R >=") + "R >=".Length).Trim();
									R = decimal.Parse(RValue);

									isSSDD = breakpoints.Contains("SDD <=");
									string SValue = breakpoints.Substring(0, breakpoints.LastIndexOf("R >=")).Replace("S <=", string.Empty).Replace("SDD <=", string.Empty).Replace("(SDD)", string.Empty).Trim();
									S = decimal.Parse(SValue);

									// When R is exactly double S there is no step between them, so
									// R is moved just above S; with S <= 2 R >= 4, any MIC above
									// 2, such as 3, is then resistant rather than intermediate.
									if (R == S * 2)
									{
										R = S + 0.00001m;
									}
								}
								else
								{
									// With only an S breakpoint, R = -1 makes every MIC above S
									// resistant: S <= 1 turns MIC 2 resistant.
									string SValue = breakpoints.Replace("S <=", string.Empty).Trim();
									S = decimal.Parse(SValue);
									R = -1m;
								}

								// Against S = 2 and R = 8, MIC 1 is susceptible, 4 is intermediate
								// (SDD when the text has SDD) and 8 is resistant.
								if (drugConcentration <= S)
								{
									if (hasSDD & isSSDD)
									{
										cell.Style = new DataGridViewCellStyle { BackColor = SusceptibleDoseDependentColor, SelectionBackColor = SusceptibleDoseDependentColor, ForeColor = TextColor, SelectionForeColor = TextColor };
									}
									else
									{
										cell.Style = new DataGridViewCellStyle { BackColor = SusceptibleColor, SelectionBackColor = SusceptibleColor, ForeColor = TextColor, SelectionForeColor = TextColor };
									}
								}
								else if (R == -1 || drugConcentration >= R)
								{
									cell.Style = new DataGridViewCellStyle { BackColor = ResistantColor, SelectionBackColor = ResistantColor, ForeColor = TextColor, SelectionForeColor = TextColor };
								}
								else
								{
									if (hasSDD)
									{
										cell.Style = new DataGridViewCellStyle { BackColor = SusceptibleDoseDependentColor, SelectionBackColor = SusceptibleDoseDependentColor, ForeColor = TextColor, SelectionForeColor = TextColor };
									}
									else
									{
										cell.Style = new DataGridViewCellStyle { BackColor = IntermediateColor, SelectionBackColor = IntermediateColor, ForeColor = TextColor, SelectionForeColor = TextColor };
									}
								}
							}
							break;
					}
				}
			}
		}

		#region "Structures"

		private struct PageDetails
		{
			public int columns;
			public int rows;
			public int startCol;
			public int startRow;
		}

		private struct Type_ClusterDates
		{
			public DateTime[] StartDate;
			public DateTime[] EndDate;
		}

		private struct Type_ColumnWidths
		{
			public int OriginalWidth;
			public int NewWidth;
		}

		/// <summary>
		/// Row codes and descriptions come at up to three levels plus combined forms, with column
		/// codes and column data held in arrays.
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
		/// Each array field holds one value per entry of DrugTested alongside the organism's row
		/// codes and descriptions.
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

		#endregion

	}
}
