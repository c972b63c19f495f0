/*
 * Holds shared constants and small helper types: file extension strings, import format labels with
 * case-insensitive groupings of them, two parallel sets of susceptibility summary codes, text
 * tokens, animal-data field names, a ListView column comparer, and two structs describing an
 * import's date layout and file layout. The types do not call one another; the one cross-reference
 * is VetFields.Common, which draws on CommonFields.Location values. Several static members depend
 * on the textual order of static initializers within their class.
 */
using System;
using System.Collections.Generic;

namespace TorroTec
{
	#region FILES
	public class FileExtensions
	{
		/// <summary>
		/// Each extension includes its leading dot. The private setters are never used here, so
		/// these act as constants, but being properties rather than const they cannot appear in
		/// switch case labels or attribute arguments.
		/// </summary>
		public static string Report { get; private set; } = ".rpt";
		public static string Macro { get; private set; } = ".mcr";
		public static string CSV { get; private set; } = ".csv";
		public static string Text { get; private set; } = ".txt";
		public static string SQLite { get; private set; } = ".sqlite";
		public static string dBASE { get; private set; } = ".dbf";
		public static string Access { get; private set; } = ".accdb";
		public static string LegacyAccess { get; private set; } = ".mdb";
		public static string Excel { get; private set; } = ".xlsx";
		public static string Word { get; private set; } = ".docx";
		public static string PDF { get; private set; } = ".pdf";
		public static string XML { get; private set; } = ".xml";
		public static string Zip { get; private set; } = ".zip";
	}

	#endregion	

	/// <summary>
	/// Labels are matched as plain strings. The sets at the bottom compare ignoring case, so a
	/// stored "excel" still counts as the Excel format.
	/// </summary>
	public class BacLinkInputFileFormats
	{
		public static string TextDelimited { get; private set; } = "TEXT (DELIMITED)";
		public static string TextFixedColumns { get; private set; } = "TEXT (FIXED COLUMNS)";
		public static string dBASE { get; private set; } = "DBASE";
		public static string Access { get; private set; } = "ACCESS";
		public static string Excel { get; private set; } = "EXCEL";
		public static string BD_Epicenter { get; private set; } = "BDEPICENTER";
		public static string Copernico { get; private set; } = "COPERNICO";
		public static string MicroscanInterface { get; private set; } = "MICROSCAN (INTERFACE)";
		public static string MicroscanLabPro { get; private set; } = "MICROSCAN (LABPRO EXPORT)";
		public static string Osiris { get; private set; } = "OSIRIS";
		public static string SensititreInterface { get; private set; } = "SENSITITRE (ASTM)";
		public static string SensititreExport { get; private set; } = "SENSITITRE (EXPORT)";
		public static string SIRscan { get; private set; } = "SIRSCAN";
		public static string Vitek_Observa { get; private set; } = "VITEK (OBSERVA)";
		public static string Vitek_Compact_Vitek2 { get; private set; } = "VITEK (COMPACT)";
		public static string Vitek_KERN { get; private set; } = "VITEK (KERN)";
		public static string Vitek_MAESTRIA { get; private set; } = "VITEK (MAESTRIA)";
		public static string Vitek_MYLA { get; private set; } = "VITEK (MYLA)";
		public static string Vitek_REAL { get; private set; } = "VITEK (REAL)";
		public static string Cerner_Millennium { get; private set; } = "CERNER MILLENNIUM";
		public static string MIKRA_Croatia { get; private set; } = "CROATIA-MIKRA";
		public static string MEDITECH { get; private set; } = "MEDITECH";
		public static string MICLIS { get; private set; } = "MICLIS";
		public static string NARMS { get; private set; } = "NARMS";
		public static string Sunquest { get; private set; } = "SUNQUEST";
		public static string QUARIVAN_Excel { get; private set; } = "QUARIVAN (EXCEL)";
		public static string HISP_India_DHIS2 { get; private set; } = "HISP INDIA DHIS2";
		public static string SILAB_Text { get; private set; } = "SILAB (TEXT)";
		public static string SILAB_Excel { get; private set; } = "SILAB";
		public static string DEPRECATED_DisaLab { get; private set; } = "DISALAB";
		public static string OpenLDR { get; private set; } = "OpenLDR";
		public static string LabBook { get; private set; } = "LABBOOK";
		public static string BLIS { get; private set; } = "BLIS";
		public static string SENAITE { get; private set; } = "SENAITE";
		public static string ALIS { get; private set; } = "ALIS";
		public static string PrilaLia_Text { get; private set; } = "PRILALIA (TEXT)";
		public static string PrilaLia_Excel { get; private set; } = "PRILALIA (EXCEL)";
		public static string DalmeRix_CSV { get; private set; } = "IXROVIO-NET-CSV";
		public static string SEDRI_LIMS { get; private set; } = "SEDRI-LIMS";

		/// <summary>
		/// Static property initializers run in textual order, so the format strings above are
		/// already assigned when these sets are built. Moving these lines above those properties
		/// would fill the sets with nulls instead of labels.
		/// </summary>
		public static HashSet<string> PrilaLia_Exports { get; private set; } = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase) { PrilaLia_Text, PrilaLia_Excel };
		public static HashSet<string> ExcelFormats { get; private set; } = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase) { Excel, QUARIVAN_Excel, ALIS, PrilaLia_Excel, SILAB_Excel };
		/// <summary>
		/// Lists the text-based formats, mixing property values with literal labels that have no
		/// property of their own. For example, DelimitedFormats.Contains("meditech") is true
		/// because of the ignore-case comparer. The readonly modifier only fixes the reference; the
		/// set's contents can still change.
		/// </summary>
		public static readonly HashSet<string> DelimitedFormats = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase)
				{ TextDelimited,
				"MICROSCAN (MAE)",
				"MICROSCAN (KENTAI)",
				MicroscanLabPro,
				"MIC 2000",
				MEDITECH,
				Cerner_Millennium,
				Copernico,
				Sunquest,
				Vitek_Compact_Vitek2,
				BD_Epicenter,
				SENAITE,
				SensititreExport,
				HISP_India_DHIS2,
				DEPRECATED_DisaLab,
				OpenLDR,
				LabBook,
				BLIS,
				DalmeRix_CSV,
				PrilaLia_Text,
				SILAB_Text,
				SEDRI_LIMS,
				Vitek_MAESTRIA,
				Vitek_REAL,
				Vitek_MYLA,
				Vitek_KERN
			};
	}

	/// <summary>
	/// 	Abbreviations used in Susceptibility Summary tables as Summary Type codes in CALNEVIO.
	/// </summary>
	public class SusceptibilitySummaryTypeCodes
	{
		public static readonly string Susceptible = "S";
		public static readonly string Resistant = "R";
		public static readonly string NonSusceptible = "NS";
		public static readonly string NonResistant = "NR";
		public static readonly string Intermediate = "I";
		public static readonly string SusceptibleDoseDependent = "SDD";
		public static readonly string WildType = "WT";
		public static readonly string NonWildType = "NWT";
	}
	public class SusceptibilitySummaryTypeColumnNameCodes
	{
		public static readonly string Susceptible = "S";
		public static readonly string Resistant = "R";
		public static readonly string NonSusceptible = "C";
		public static readonly string NonResistant = "E";
		public static readonly string Intermediate = "I";
		public static readonly string SusceptibleDoseDependent = "D";
		public static readonly string WildType = "W";
		public static readonly string NonWildType = "T";
	}

	public static class TextConstants
	{
		public static string HyphenSpacer { get; private set; } = " - ";
		public static char TabChar { get; private set; } = '\t';
		public static char Backslash { get; private set; } = '\\';

		/// <summary>
		/// These two are const, unlike the properties above, so they can be used in constant
		/// expressions. TwoDoubleQuotes is the escaped form of one quote inside a quoted CSV field.
		/// </summary>
		public const string DoubleQuote = "\"";
		public const string TwoDoubleQuotes = "\"\"";
	}

	#region Vet 

	public class VetFields
	{
		public static string AnimalType { get; private set; } = "ANIM_TYPE";
		public static string FoodType { get; private set; } = "FOOD_TYPE";
		public static string Food { get; private set; } = "FOOD";
		public static string MarketCategory { get; private set; } = "MARKET_CAT";
		public static string Brand { get; private set; } = "BRAND";
		public static string AnimalSpecies { get; private set; } = "SPECIES";
		public static string CountryOfAnimal { get; private set; } = "ANIM_CNTRY";
		/// <summary>
		/// The animal fields referenced here are declared above this line, so they are already set
		/// when the array is built; any of them declared below it would appear as null. The three
		/// location entries come from CommonFields. Elements of the array can be overwritten even
		/// though the property setter is private.
		/// </summary>
		public static string[] Common { get; private set; } = { CommonFields.Location.City, CommonFields.Location.County, CommonFields.Location.State, AnimalSpecies, AnimalType, Food, MarketCategory, Brand };
		public static string InfectionType { get; private set; } = "EV_INFTYPE";
		public static string AST_Instrument { get; private set; } = "EV_ASTINST";
		public static string AST_Standard_Other { get; private set; } = "EV_ASTSTDO";
		public static string ESBL_ConfirmationTechnique { get; private set; } = "EV_ESBLTEC";
		public static string ESBL_ConfirmationTechnique_Other { get; private set; } = "EV_ESBLOTH";
		public static string AmpC_ConfirmationTechnique { get; private set; } = "EV_AMPCTEC";
		public static string AmpC_ConfirmationTechnique_Other { get; private set; } = "EV_AMPCOTH";
		public static string VirulentStrain { get; private set; } = "EV_VIR_STR";
		public static string VirulenceTestingTechnique { get; private set; } = "EV_VIR_TEC";
		public static string VirulenceTestingTechnique_Other { get; private set; } = "EV_VIR_OTH";
		public static string AquaticSpeciesGroup { get; private set; } = "AQ_SPGROUP";
		public static string Breed { get; private set; } = "BREED";
		public static string FundingSource { get; private set; } = "FUNDINGSRC";
		public static string HealthStatus { get; private set; } = "HEALTH_STS";
		public static string HistoryOfTreatment { get; private set; } = "HIST_TREAT";
		public static string SuspectedDisease { get; private set; } = "DIS_SUSP";
		public static string NumberOfAnimalsAtRisk { get; private set; } = "NUM_AN_RSK";
		public static string NumberOfAnimalsAffected { get; private set; } = "NUM_AN_AFF";
		public static string Utilization { get; private set; } = "UTILIZTN";
		public static string WaterType { get; private set; } = "WATER_TYPE";
		public static string SurveillanceProgram { get; private set; } = "SURV_PROG";
		public static string DataRepresentativeness { get; private set; } = "DATA_REP";
		public static string DataYear { get; private set; } = "DATA_YEAR";

		public static string SubjectOrigin { get; private set; } = "AMSUB_ORIG";
		public static string SurveyType { get; private set; } = "AMSUR_TYPE";
		public static string ResistancePhenotype { get; private set; } = "AMRES_PHEN";
	}

	#endregion

	/// <summary>
	/// Sorts ListView rows by the text of one subitem column. It starts with column 0 in ascending
	/// order.
	/// </summary>
	public class ListViewItemComparer : System.Collections.IComparer
	{
		protected int ColumnIndex { get; set; }
		protected System.Windows.Forms.SortOrder Order { get; set; } = System.Windows.Forms.SortOrder.Ascending;

		/// <summary>
		/// This only records the column and direction; rows are reordered on the next sort that
		/// uses this comparer.
		/// </summary>
		public void ChangeSortOrder(int columnIndex_, System.Windows.Forms.SortOrder order_)
		{
			ColumnIndex = columnIndex_;
			Order = order_;
		}

		/// <summary>
		/// Both arguments must be ListViewItem, or the casts throw. Each row must have a subitem at
		/// ColumnIndex, or the indexer throws. String.Compare here is culture-aware and
		/// case-sensitive. For example, "apple" against "Banana" gives a negative result, so
		/// "apple" sorts first in ascending order. Any other order value, including None, negates
		/// the result, which reverses the sort.
		/// </summary>
		public virtual int Compare(object x, object y)
		{
			var item_X = (System.Windows.Forms.ListViewItem)x;
			var item_Y = (System.Windows.Forms.ListViewItem)y;

			string node1Value = item_X.SubItems[ColumnIndex].Text;
			string node2Value = item_Y.SubItems[ColumnIndex].Text;

			int returnval = String.Compare(node1Value, node2Value);
			if (Order == System.Windows.Forms.SortOrder.Ascending)
				return returnval;
			return -returnval;
		}
	}

	/// <summary>
	/// Describes how date text is laid out for import. The position fields record where the day,
	/// month and year parts sit, and HasCentury records whether the year carries four digits.
	/// </summary>
	public struct Type_ImportDate
	{
		public string DateFormat;
		public bool ValidFormat;
		public string DateDelimiter;
		public int DayPosition;
		public int MonthPosition;
		public int YearPosition;
		public bool HasCentury;
		public bool RecentYears;
		/// <summary>
		/// A default-constructed struct already has zeros and false. Calling this differs in one
		/// way: it turns the two strings from null into empty strings, so code can test their
		/// length without a null check.
		/// </summary>
		public void Initialize()
		{
			DateDelimiter = string.Empty;
			DateFormat = string.Empty;
			DayPosition = 0;
			HasCentury = false;
			MonthPosition = 0;
			ValidFormat = false;
			YearPosition = 0;

			// Automatically complete a year of 2 digits with the most recent century
			RecentYears = false;
		}
	}

	/// <summary>
	/// 		Describes the characteristics of each file type in CALNEVIO.
	/// </summary>
	public struct Type_ImportFileStructure
	{
		public string FileFormat;
		public bool Header;
		public bool SingleRows;
		public string FieldDelimiter;
		public bool VariableSequence;
		public bool MultipleMethodsPerLine;
		public bool[] MethodTested;     // Index: 0=Disc [Inhibition], 1=Dilution[MIC], 2=Screening      
		public bool HasAntibioticResults;
		public string TestGuidelines;
		public bool Proprietary;
		public bool ProprietaryFixed;
		public string DataFileLocation;
		public string DataFileName;
		public string DataTableName;
		public string ExcelStartColumn;
		public int ExcelStartRow;
		public string FileOrigin;
		public int CodePage;

		/// <summary>
		/// MethodTested is null in a default struct, so indexing it before calling Initialize
		/// throws. Calling it gives three false entries, one per method slot. Because MethodTested
		/// is an array, copying the struct copies only the reference, and both copies then share
		/// the same flags.
		/// </summary>
		public void Initialize()
		{
			MethodTested = new bool[3];
		}
	}

}
