/*
 * Builds the column definitions for summary reports in two parallel arrays, theOutputFields and
 * theOutputFieldsOtherInfo, which share one index and are both filled through
 * MakeOutputFieldDefinition. DefineSummaryClusterDetectionFields grows both arrays and appends the
 * result columns of the chosen detection method after the base summary fields.
 * DefineSummaryColumns writes the counted summary columns from a given starting index. It chooses
 * date periods, age groups or lookup headings according to the field that the summary variable
 * points at, or trims the arrays when no summary variable is chosen. GetNumProfileDrugs and
 * GetFieldLength work out the sizes that those columns need: the largest drug count, the combined
 * width of the drug codes, and the display width of a field.
 */
using System;
using System.Linq;

using System.Windows.Forms;
using Microsoft.VisualBasic;



namespace CALNEVIO
{
	static partial class modReports
	{
		
		/// <summary>
		/// Appends the result columns of one detection method to the output field arrays, starting
		/// at index numBaseSummaryFields + 1. The column count written back through
		/// numClusterSummaryFields is 13 for the scan-statistic methods, 9 for the CUSUM and
		/// moving-average methods and 0 for SpatialMultinomial. With numFieldsTotal and
		/// numBaseSummaryFields both 20 and a scan method, the arrays grow to 34 slots and columns
		/// 21 to 33 are written.
		/// </summary>
		static private void DefineSummaryClusterDetectionFields (ClusterAnalysisMethod clusterDetectionAlgorithm,
			ref int numClusterSummaryFields, ref TorroTec.DataField[] theOutputFields,  int numFieldsTotal,
			ref DataFieldOtherInfo[] theOutputFieldsOtherInfo,  int numBaseSummaryFields)
        {
            // Declared without values because every branch that builds a field assigns all three
            // before MakeOutputFieldDefinition reads them by ref.
            string columnStatusScreen;
			string columnStatusPrinter;
			string columnStatusExport;

			// The first pass only sizes the arrays. A method that no case matches leaves
			// numClusterSummaryFields at the caller's value, and the second switch then throws.
			switch (clusterDetectionAlgorithm)
			{
				case ClusterAnalysisMethod.SpaceTimePermutation:
				case ClusterAnalysisMethod.SpaceTimePoisson:
				case ClusterAnalysisMethod.TemporalPoisson:
				case ClusterAnalysisMethod.SpaceTimeUniform:
				case ClusterAnalysisMethod.TemporalUniform:
				case ClusterAnalysisMethod.TemporalMultinomial:
				case ClusterAnalysisMethod.SpaceTimeMultinomial:
					// Must equal the count of MakeOutputFieldDefinition calls in the matching
					// branch of the second switch, or the resize below leaves too few slots or
					// unused ones.
					numClusterSummaryFields = 13;
					break;
				case ClusterAnalysisMethod.CusumMild:
				case ClusterAnalysisMethod.CusumMedium:
				case ClusterAnalysisMethod.CusumUltra:
					numClusterSummaryFields = 9;
					break;
				case ClusterAnalysisMethod.MovingAverage:
				case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
					numClusterSummaryFields = 9;
					break;
				case ClusterAnalysisMethod.SpatialMultinomial:
					// SpatialMultinomial adds no columns, so the resize below only adds the single
					// extra slot.
					numClusterSummaryFields = 0;
					break;
			}

			// The extra slot keeps the highest index numBaseSummaryFields +
			// numClusterSummaryFields within bounds as long as numBaseSummaryFields is no larger
			// than numFieldsTotal. Both arrays are resized together so that they stay
			// index-aligned.
			System.Array.Resize(ref theOutputFields,  numFieldsTotal + numClusterSummaryFields + 1);
			System.Array.Resize(ref theOutputFieldsOtherInfo,  numFieldsTotal + numClusterSummaryFields + 1);

			// The second pass writes the fields. Each block sets every attribute again because all
			// of them are passed by ref and the same locals are reused for the next field.
			switch (clusterDetectionAlgorithm)
			{
				case ClusterAnalysisMethod.SpaceTimePermutation:
				case ClusterAnalysisMethod.SpaceTimePoisson:
				case ClusterAnalysisMethod.TemporalPoisson:
				case ClusterAnalysisMethod.SpaceTimeUniform:
				case ClusterAnalysisMethod.TemporalUniform:
				case ClusterAnalysisMethod.TemporalMultinomial:
				case ClusterAnalysisMethod.SpaceTimeMultinomial:
					// The report name column comes first. It is hidden on screen and printer but
					// still exported, so that exported rows keep their report.
					int currentDataFieldNum = numBaseSummaryFields + 1;
					string currentDbName = "ReportName";
					int currentDbLength = 100;
					string currentDbType = TorroTec.FieldTypes.Text;
					string currentTitle = TorroTec.TorroTec_Resources.Resources.ReportName;
					string currentUnits = string.Empty;
					// HIDDEN on both screen and printer with EXPORT means the column reaches
					// exports only.
					columnStatusScreen = "HIDDEN";
					columnStatusPrinter = "HIDDEN";
					columnStatusExport = "EXPORT";
					bool currentTitleNotSetByUser = true;
					string currentJustification = "C";
					int currentPrecision = 0;
					bool currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 2;
					currentDbName = "ClustNum";
					currentDbLength = 5;
					currentDbType = TorroTec.FieldTypes.Integer_;
					currentTitle = TorroTec.TorroTec_Resources.Resources.ClusterNumber;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 3;
					currentDbName = "Rec_Interv";
					currentDbLength = 64;
					currentDbType = TorroTec.FieldTypes.Double_;
					currentTitle = TorroTec.TorroTec_Resources.Resources.RecurrenceInterval;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 4;
					currentDbName = "pvalue";
					currentDbLength = 6;
					currentDbType = TorroTec.FieldTypes.Double_;
					currentTitle = TorroTec.TorroTec_Resources.Resources.PValue;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					// The p-value column is the only cluster column given precision -1. The other
					// columns use 0 or 2.
					currentPrecision = -1;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					// The cluster dates column is left-justified and has a longer text length than
					// the numeric columns, since it holds a date range as text.
					currentDataFieldNum = numBaseSummaryFields + 5;
					currentDbName = "ClustDates";
					currentDbLength = 200;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = TorroTec.TorroTec_Resources.Resources.ClusterDates;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "L";
					currentPrecision = 0;
					currentStillBeingDone = false;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					// Start and end dates are kept as typed Date fields but are hidden everywhere
					// and marked NO_EXPORT. They do not appear in any output; the readable range
					// is in ClustDates.
					currentDataFieldNum = numBaseSummaryFields + 6;
					currentDbName = "StartDate";
					currentDbLength = 15;
					currentDbType = TorroTec.FieldTypes.Date_;
					currentTitle = TorroTec.TorroTec_Resources.Resources.StartDate;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDDEN";
					columnStatusPrinter = "HIDDEN";
					columnStatusExport = "NO_EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "L";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 7;
					currentDbName = "EndDate";
					currentDbLength = 15;
					currentDbType = TorroTec.FieldTypes.Date_;
					currentTitle = TorroTec.TorroTec_Resources.Resources.EndDate;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDDEN";
					columnStatusPrinter = "HIDDEN";
					columnStatusExport = "NO_EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "L";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					// Observed and expected counts are Numeric, not Integer. The expected count
					// carries precision 2.
					currentDataFieldNum = numBaseSummaryFields + 8;
					currentDbName = "ObsLoc";
					currentDbLength = 10;
					currentDbType = TorroTec.FieldTypes.Numeric;
					currentTitle = TorroTec.TorroTec_Resources.Resources.NumberObserved;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = false;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 9;
					currentDbName = "ExpLoc";
					currentDbLength = 10;
					currentDbType = TorroTec.FieldTypes.Numeric;
					currentTitle = TorroTec.TorroTec_Resources.Resources.NumberExpected;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 2;
					currentStillBeingDone = false;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 10;
					currentDbName = "NumLocs";
					currentDbLength = 10;
					currentDbType = TorroTec.FieldTypes.Integer_;
					currentTitle = TorroTec.TorroTec_Resources.Resources.NumberOfLocations;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 2;
					currentStillBeingDone = false;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 11;
					currentDbName = "Radius";
					currentDbLength = 10;
					currentDbType = TorroTec.FieldTypes.Double_;
					currentTitle = TorroTec.TorroTec_Resources.Resources.Radius;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 2;
					currentStillBeingDone = false;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					// The coordinate columns have fixed titles "X" and "Y" rather than resource
					// strings, so they read the same in every language.
					currentDataFieldNum = numBaseSummaryFields + 12;
					currentDbName = "CoordX";
					currentDbLength = 10;
					currentDbType = TorroTec.FieldTypes.Double_;
					currentTitle = "X";
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 2;
					currentStillBeingDone = false;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 13;
					currentDbName = "CoordY";
					currentDbLength = 10;
					currentDbType = TorroTec.FieldTypes.Double_;
					currentTitle = "Y";
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 2;
					currentStillBeingDone = false;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);
					// Scan-statistic methods end at offset 13, which matches the 13 counted in the
					// first switch.
					break;

				// The current... locals used here were declared in the case section above. C#
				// gives them the whole switch block as scope, and each one is assigned below
				// before use, so this section compiles without declaring them again.
				case ClusterAnalysisMethod.CusumMild:
				case ClusterAnalysisMethod.CusumMedium:
				case ClusterAnalysisMethod.CusumUltra:
				case ClusterAnalysisMethod.MovingAverage:
				case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
					// cluster code
					currentDataFieldNum = numBaseSummaryFields + 1;
					// CUSUM, moving-average and EWMA methods share one set of 9 columns. Each of
					// them gets both a CUSUM and an EWMA column.
					currentDbName = "ClustCode";
					currentDbLength = 255;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = TorroTec.TorroTec_Resources.Resources.ClusterCode;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					// description marking cluster
					currentDataFieldNum = numBaseSummaryFields + 2;
					currentDbName = "ClustDesc";
					currentDbLength = 255;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = TorroTec.TorroTec_Resources.Resources.ClusterDescription;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 3;
					currentDbName = "Per_total";
					currentDbLength = 200;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = TorroTec.TorroTec_Resources.Resources.PeriodTotal;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 4;
					currentDbName = "Mean";
					currentDbLength = 200;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = TorroTec.TorroTec_Resources.Resources.Mean;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 5;
					currentDbName = "StdDev";
					currentDbLength = 200;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = TorroTec.TorroTec_Resources.Resources.StandardDeviation;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 6;
					currentDbName = "NumStdDev";
					currentDbLength = 200;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = TorroTec.TorroTec_Resources.Resources.StandardDeviationsAboveTheMean;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					currentDataFieldNum = numBaseSummaryFields + 7;
					currentDbName = "CUSUM";
					currentDbLength = 200;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = "CUSUM";
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					// Like the X and Y coordinates, the title is a fixed literal that no resource
					// string supplies.
					currentDataFieldNum = numBaseSummaryFields + 8;
					currentDbName = "EWMA";
					currentDbLength = 200;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = "EWMA";
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "C";
					currentPrecision = 0;
					currentStillBeingDone = true;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);

					// Same definition as ClustDates in the scan-statistic branch, but at offset 9
					// here, the last of the 9 counted.
					currentDataFieldNum = numBaseSummaryFields + 9;
					currentDbName = "ClustDates";
					currentDbLength = 200;
					currentDbType = TorroTec.FieldTypes.Text;
					currentTitle = TorroTec.TorroTec_Resources.Resources.ClusterDates;
					currentUnits = string.Empty;
					columnStatusScreen = "HIDABLE";
					columnStatusPrinter = "NOTFIXED_HIDABLE";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = true;
					currentJustification = "L";
					currentPrecision = 0;
					currentStillBeingDone = false;

					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						 ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,  ref columnStatusScreen,
						 ref columnStatusPrinter,  ref columnStatusExport,  ref currentTitleNotSetByUser,  ref currentJustification, 
						 ref currentPrecision, ref currentStillBeingDone);
					break;

				// No columns are written. The arrays keep only the one slot added by the resize.
				case ClusterAnalysisMethod.SpatialMultinomial:
					break;

				// Thrown only after both arrays have been resized, so the caller's arrays are
				// already changed when the exception arrives.
				default:
					throw new System.ArgumentException ("Unknown Analysis Method");
			}

		}
		
		/// <summary>
		/// Writes the per-category count columns COLUMN0, COLUMN1 and so on from
		/// firstSummaryColumnIndex onward. The kind of headings depends on the lab field chosen as
		/// the summary variable: date periods, fixed age groups or lookup headings.
		/// columnStatusScreen and columnStatusPrinter are ref, so the caller's variables keep the
		/// values of the last column written; columnStatusExport is by value, so changes to it stay
		/// local.
		/// </summary>
		static private void DefineSummaryColumns (int analysisSummaryColumnVariable, System.DateTime theStartDate, 
			System.DateTime theEndDate, string theTimeInterval, ref string columnStatusScreen,
			ref string columnStatusPrinter, string columnStatusExport, int firstSummaryColumnIndex,
			ref TorroTec.DataField[] theOutputFields, ref DataFieldOtherInfo[] theOutputFieldsOtherInfo,
			TorroTec.DataField[] theLabDataFields, string[] theSummaryColumnHeadings)

        {
			int numColumns;
			int loopEnd;
			string currentTitle = string.Empty;
			bool currentTitleNotSetByUser = false;

				
			// With no summary variable, both arrays are cut to firstSummaryColumnIndex slots. Only
			// indexes below the first summary column survive, and no columns are written.
			if (analysisSummaryColumnVariable == modAnalysisRoutines.NoneOptionValue)
			{
				System.Array.Resize(ref theOutputFields,  firstSummaryColumnIndex);
				System.Array.Resize(ref theOutputFieldsOtherInfo,  firstSummaryColumnIndex);
				return;
			}
			
			
			// A null dbType is compared as an empty string, so a field without a type takes
			// neither the date path nor an exception.
			if ((theLabDataFields[analysisSummaryColumnVariable].dbType ?? "") == (TorroTec.FieldTypes.Date_ ?? ""))
			{
				// DateDiff counts whole intervals of the theTimeInterval kind, and the +1 includes
				// both ends. For "m" from 15-Jan to 3-Mar, DateDiff gives 2, so there are 3
				// columns.
				if (theStartDate != System.DateTime.MinValue && theEndDate != System.DateTime.MinValue)
				{
					numColumns = (int) (DateAndTime.DateDiff(theTimeInterval, theStartDate, theEndDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
				}
				else
				{
					// When either date is unset, one period column is made and titles are counted
					// from today's date.
					numColumns = 1;
					theStartDate = System.DateTime.Now.Date;
				}
				// Capped at 199 so that date columns use indexes 1 to 199 only and never reach
				// index 200, which the loop below keeps for Other.
				if (numColumns > 200)
				{
					numColumns = 199;
				}

				switch (theTimeInterval ?? "")
				{
					// Monthly reports always get at least 12 columns. With 12 or fewer, the titles
					// below come from the month-name table.
					case "m":
						if (numColumns < 12)
						{
							numColumns = 12;
						}
	                    break;
					case "yyyy":
						break;

				}

				// number of date colulmns plus other plus unkown
				for (int i = 0; i <= 200; i++)
				{
					// The loop always writes 201 columns, 0 to 200, whatever numColumns is. Unused
					// period slots become hidden, non-exported columns rather than being left out.
					// Each pass first resets the statuses to the visible default.
					columnStatusScreen = string.Empty;
					columnStatusPrinter = "NOTFIXED";
					columnStatusExport = "EXPORT";
					currentTitleNotSetByUser = false;

					// Case 200 is a separate label, so i = 200 goes to Other and not to the
					// default section, even though the default section is listed first.
					switch (i)
					{
						// Column 0 gathers records whose date is unknown. It is hidden on screen
						// and printer and marked EXPORTABLE, the only column given that export
						// status.
						case 0:
							columnStatusScreen = "HIDDEN";
							columnStatusPrinter = "HIDDEN";
							columnStatusExport = "EXPORTABLE";
							currentTitle = TorroTec.TorroTec_Resources.Resources.Unknown;
							break;
						default:
							// Indexes above numColumns are period slots that no period fills. With
							// 3 monthly periods raised to 12, slots 13 to 199 go to the else
							// branch.
							if (i >= 1 && i <= numColumns)
							{
								switch (theTimeInterval ?? "")
								{
									// Only the first daily column shows the year. Later ones show
									// day and month, so that headings stay short.
									case "d":
										if (i == 1)
										{
											currentTitle = TorroTec.DateTimeExtensions.ToInvarientString(theStartDate.AddDays ((double) (i - 1)), "d-MMM-yy");
										}
										else
										{
											currentTitle = TorroTec.DateTimeExtensions.ToInvarientString(theStartDate.AddDays ((double) (i - 1)), "d-MMM");

										}
	                                    break;
									case "w":
										// Each weekly column starts 7 days after the previous one.
										// Week formats the title from that date.
										currentTitle = modAnalysisRoutines.Week(theStartDate.AddDays(((double) (i - 1))*7), true);
	                                    break;
									// When there are 12 or fewer columns, titles come from the
									// month-name table by column position i. Column 1 gets entry 1
									// whatever month theStartDate falls in.
									case "m":
										if (numColumns <= 12)
										{
											currentTitle = Globals.s_monthNames[i].Item2;
										}
										else
										{
											// With more than 12 monthly columns, each title is the
											// month reached by adding i - 1 months to the start
											// date, written as M/yy. For a start in Nov 2023,
											// column 3 is 1/24.
											currentTitle = TorroTec.DateTimeExtensions.ToInvarientString(theStartDate.AddMonths (i - 1), "M/yy");
										}
	                                    break;
									case "q":
										// Quarters step with DateAdd using the same interval code
										// that DateDiff used above. Quarter formats the resulting
										// date.
										currentTitle = modAnalysisRoutines.Quarter(DateAndTime.DateAdd(theTimeInterval, i - 1, theStartDate), true);
	                                    break;
									case "yyyy":
										currentTitle = TorroTec.DateTimeExtensions.ToInvarientString(theStartDate.AddYears (i - 1), "yyyy");
	                                    break;
								}
							}
							else
							{
								// empty columns
								columnStatusScreen = "HIDDEN";
								columnStatusPrinter = "HIDDEN";
								columnStatusExport = "NO_EXPORT";
								currentTitle = string.Empty;
							}
	                        break;
						// Other collects values outside the period range. Unlike the period
						// columns, it can be hidden by the user and has its title flagged as not
						// user-set.
						case 200:
							currentTitle = TorroTec.TorroTec_Resources.Resources.Other;
							columnStatusScreen = "HIDABLE";
							columnStatusPrinter = "NOTFIXED_HIDABLE";
							columnStatusExport = "EXPORT";
							currentTitleNotSetByUser = true;
							break;
					}

					// Every summary column, whichever path made it, is an Integer count named
					// COLUMN plus its index, 5 wide and right-justified. Only the title and
					// statuses differ between columns.
					int currentDataFieldNum = firstSummaryColumnIndex + i;
					string currentDbName = string.Format("COLUMN{0}", i);
					int currentDbLength = 5;
					string currentDbType = TorroTec.FieldTypes.Integer_;
					string currentUnits = string.Empty;
					string currentJustification = "R";
					int currentPrecision = 0;
					bool currentStillBeingDone = false;
					
					MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
						ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,
						ref  columnStatusScreen, ref  columnStatusPrinter, ref  columnStatusExport, ref  currentTitleNotSetByUser,
						ref currentJustification, ref currentPrecision, ref currentStillBeingDone);
				}
	            // Returns so that the date columns are not followed by the age or lookup columns
	            // below.
	            return;
			}
			
			// The age field is recognised by its database name, not by its type.
			if ((theLabDataFields[analysisSummaryColumnVariable].dbName ?? "") == (TorroTec.CommonFields.Origin.Age ?? ""))
			{
					// age groups
					loopEnd = Information.UBound(theSummaryColumnHeadings, 1);
					// Only the upper bound of theSummaryColumnHeadings is used on this path. The
					// titles are the fixed age groups, whatever text the array holds.
					for (int i = 0; i <= loopEnd; i++)
					{
						columnStatusScreen = string.Empty;
						columnStatusPrinter = "NOTFIXED";
						columnStatusExport = "EXPORT";
						currentTitleNotSetByUser = false;

						switch (i)
						{
							case 0:
								currentTitle = TorroTec.TorroTec_Resources.Resources.Unknown;
								break;
							case 1:
								currentTitle = TorroTec.AgeGroups.LessThanOne;
								break;
							case 2:
								currentTitle = TorroTec.AgeGroups._01_04;
								break;
							case 3:
								currentTitle = TorroTec.AgeGroups._05_14;
								break;
							case 4:
								currentTitle = TorroTec.AgeGroups._15_24;
								break;
							case 5:
								currentTitle = TorroTec.AgeGroups._25_34;
								break;
							case 6:
								currentTitle = TorroTec.AgeGroups._35_44;
								break;
							case 7:
								currentTitle = TorroTec.AgeGroups._45_54;
								break;
							case 8:
								currentTitle = TorroTec.AgeGroups._55_64;
								break;
							case 9:
								currentTitle = TorroTec.AgeGroups._65_74;
								break;
							case 10:
								currentTitle = TorroTec.AgeGroups._75_84;
								break;
							case 11:
								currentTitle = TorroTec.AgeGroups.EightyFiveAndOlder;
								break;
							// Any index past 11 has no age group and becomes a hidden,
							// non-exported empty column. With an upper bound of 200, columns 12 to
							// 200 are empty.
							default:
								// empty
								columnStatusScreen = "HIDDEN";
								columnStatusPrinter = "HIDDEN";
								columnStatusExport = "NO_EXPORT";
								currentTitle = string.Empty;
								break;
						}

						// Same column layout as the date path. Index i maps to
						// firstSummaryColumnIndex + i and to the name COLUMN plus i.
						int currentDataFieldNum = firstSummaryColumnIndex + i;
						string currentDbName = "COLUMN" + i.ToString();
						int currentDbLength = 5;
						string currentDbType = TorroTec.FieldTypes.Integer_;
						string currentUnits = string.Empty;
						string currentJustification = "R";
						int currentPrecision = 0;
						bool currentStillBeingDone = false;

						MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
							ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,
							ref  columnStatusScreen, ref  columnStatusPrinter, ref  columnStatusExport, ref  currentTitleNotSetByUser,
							ref currentJustification, ref currentPrecision, ref currentStillBeingDone);
					}
			}
			else
			{
					// use lookup table headings in arrray

					for (int i = 0, loopTo = Information.UBound(theSummaryColumnHeadings, 1); i <= loopTo; i++)
					{
						// Lookup columns take their titles from theSummaryColumnHeadings, except
						// for the fixed Unknown at 0 and Other at 200. If the upper bound is below
						// 200, no Other column is written.
						columnStatusScreen = string.Empty;
						columnStatusPrinter = "NOTFIXED";
						columnStatusExport = "EXPORT";
						currentTitleNotSetByUser = false;

						switch (i)
						{
							// Unlike on the age path, the Unknown column here can be hidden by the
							// user.
							case 0:
								currentTitle = TorroTec.TorroTec_Resources.Resources.Unknown;
								columnStatusScreen = "HIDABLE";
								currentTitleNotSetByUser = true;
								break;
							// Only the screen and printer statuses change here. The export status
							// stays EXPORT from the reset at the top of the pass.
							case 200:
								currentTitle = TorroTec.TorroTec_Resources.Resources.Other;
								columnStatusScreen = "HIDABLE";
								columnStatusPrinter = "NOTFIXED_HIDABLE";
								currentTitleNotSetByUser = true;
								break;
							default:
								// A heading that is exactly a tab character marks an unused slot.
								// It becomes a hidden, non-exported column, and its title is
								// cleared.
								if ((theSummaryColumnHeadings[i] ?? "") == "\t")
								{
									// empty
									columnStatusScreen = "HIDDEN";
									columnStatusPrinter = "HIDDEN";
									columnStatusExport = "NO_EXPORT";
									currentTitle = string.Empty;
								}
								else
								{
									// from lookuop table
									currentTitle = theSummaryColumnHeadings[i];
								}
								break;
						}

						// Index layout, name and type match the date and age paths, so every
						// summary column has the same shape in the report.
						int currentDataFieldNum = firstSummaryColumnIndex + i;
						string currentDbName = "COLUMN" + i.ToString();
						int currentDbLength = 5;
						string currentDbType = TorroTec.FieldTypes.Integer_;
						string currentUnits = string.Empty;
						string currentJustification = "R";
						int currentPrecision = 0;
						bool currentStillBeingDone = false;

						MakeOutputFieldDefinition (ref currentDataFieldNum, ref theOutputFields, ref theOutputFieldsOtherInfo,
							ref currentDbName, ref currentDbLength, ref currentDbType, ref currentTitle, ref currentUnits,
							ref  columnStatusScreen, ref  columnStatusPrinter, ref  columnStatusExport, ref  currentTitleNotSetByUser,
							ref currentJustification, ref currentPrecision, ref currentStillBeingDone);
					}
			}
		}

		/// <summary>
		/// Works out how many profile drugs the widest profile needs and how long the combined drug
		/// code text is. Each code counts its display length plus one separator space. For the
		/// codes "AMP", "GEN" and "CIP" that is 4 + 4 + 4 = 12. The result is capped at 255.
		/// </summary>
		static private void GetNumProfileDrugs (ref int numProfileDrugsTemp, ref int profileLongLengthMax,  int[] theProfileDrugsTotalCurrent)

        {
            string profileLongDrugField = string.Empty;
			// Profile number 0 takes every primary profile, so both outputs become maxima across
			// them. Any other profile number uses the drug list passed in.
			if (Globals.s_currentProfileNumber == 0)
			{
				numProfileDrugsTemp = 0;
				// In this branch profileLongLengthMax is only raised and never reset, so the value
				// the caller passes in acts as a floor.
				for (int i = 0, loopTo = Information.UBound(Globals.s_numProfileDrugsPrimary, 1); i <= loopTo; i++)
				{
					if (Globals.s_numProfileDrugsPrimary[i] > numProfileDrugsTemp)
					{
						numProfileDrugsTemp = Globals.s_numProfileDrugsPrimary[i];
					}
					int tempLength = 0;
					profileLongDrugField = string.Empty;
					// Drug positions in s_profileDrugs run from 1 to the profile's count. Position
					// 0 is not read.
					for (int j = 1, loopTo1 = Globals.s_numProfileDrugsPrimary[i]; j <= loopTo1; j++)
					{
						// The running length for one profile adds the code length plus one for the
						// trailing space, the same rule used on the single-profile path.
						tempLength = (int) Math.Round(tempLength + (double) (Strings.Len(Globals.s_labDrugs[Globals.s_profileDrugs[i, j]].DrugCodeDisplay) + 1));
						profileLongDrugField = profileLongDrugField + Globals.s_labDrugs[Globals.s_profileDrugs[i, j]].DrugCodeDisplay + " ";
					}
					// Keeps the longest combined code string seen across the profiles.
					if (tempLength > profileLongLengthMax)
					{
						profileLongLengthMax = tempLength;
					}
				}
			}
			else
			{
				// The drug count is the upper bound of the array, because drugs sit at indexes 1
				// to UBound. An array of length 6 gives 5 drugs.
				numProfileDrugsTemp = Information.UBound(theProfileDrugsTotalCurrent, 1);
				int tempLength = 0;
				profileLongDrugField = string.Empty;
				for (int i = 1, loopTo2 = Information.UBound(theProfileDrugsTotalCurrent, 1); i <= loopTo2; i++)
				{
					tempLength = (int) Math.Round(tempLength + (double) (Strings.Len(Globals.s_labDrugs[theProfileDrugsTotalCurrent[i]].DrugCodeDisplay) + 1));
					profileLongDrugField = profileLongDrugField + Globals.s_labDrugs[theProfileDrugsTotalCurrent[i]].DrugCodeDisplay + " ";

				}
				// Unlike the all-profiles path, this branch overwrites the caller's value instead
				// of keeping a maximum.
				profileLongLengthMax = tempLength;
			}
			// Caps the width at 255 characters. A sum of 300 becomes 255.
			profileLongLengthMax =  (int) Math.Min(profileLongLengthMax, 255);
		}

		/// <summary>
		/// Returns the display width of a field in characters. Dates always get 10. The age field
		/// gets the width of the Unknown text, at least 10. Every other field gets its dbLength. On
		/// two-byte systems the age and other widths are doubled, but the date width is not.
		/// </summary>
		static private int GetFieldLength (TorroTec.DataField theDataField)  
        {
            int GetFieldLength;
			// The date check comes first, so a field that is typed as a date and also named as the
			// age field gets 10.
			if ((theDataField.dbType ?? "") == (TorroTec.FieldTypes.Date_ ?? ""))
			{
				GetFieldLength = 10;
			}
			else if ((theDataField.dbName ?? "") == (TorroTec.CommonFields.Origin.Age ?? ""))
			{
				// The age width follows the Unknown label, the text shown for a missing age, and
				// not the field's dbLength.
				var theLength = Strings.Len(TorroTec.TorroTec_Resources.Resources.Unknown);
				
				// Doubled so that two-byte characters fit. A 7-character label needs 14 on such a
				// system.
				if (Globals.s_twoByteSystem)
				{
					theLength = theLength * 2;
				}
				
				// IIf evaluates both branches and returns an object, hence the conversion. A
				// 7-character label gives 10 on single-byte systems.
				GetFieldLength = Convert.ToInt32 (Interaction.IIf ((theLength < 10), 10, theLength));
			}
			else
			{
				// For a field with dbLength 20, the result is 20, or 40 on a two-byte system.
				GetFieldLength = theDataField.dbLength;
				// allow for GB18030 2-byte characters
				if (Globals.s_twoByteSystem)
				{
					GetFieldLength = GetFieldLength * 2;
				}
			}
			return GetFieldLength;
		}


    }

}
