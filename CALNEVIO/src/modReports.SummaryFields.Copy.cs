/*
 * Builds the column definitions for cluster and summary reports by filling a set of locals for
 * each column and passing them, along with the shared theOutputFields and theOutputFieldsOtherInfo
 * arrays, to MakeOutputFieldDefinition. DefineSummaryClusterDetectionFields first grows both
 * arrays and then writes a fixed block of cluster-result columns, chosen by analysis method, just
 * after numBaseSummaryFields. DefineSummaryColumns lays out count columns from
 * firstSummaryColumnIndex onward, with headings taken from date intervals, age groups or a
 * supplied heading list. GetNumProfileDrugs and GetFieldLength work out sizes: a drug count with
 * the widest printed drug profile from global data, and a display length for a single field.
 */
using System;
using System.Collections;                       // for ArrayList
using System.Data;                               // Added by docConvert v7.3.3 for System.Data
using System.IO;                                  // for File
using System.Reflection;                            // for Assembly
using System.Runtime.InteropServices;               // for DllImport
using System.Text;                                 // for String Functions such as StrConv
using System.Text.RegularExpressions;                // for Regex
using System.Windows.Forms;                           // for Messagebox
using System.Diagnostics;                               // for Debug
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
	/// <summary>
	/// Holds only private static helpers, which pass their results back through ref parameters, a
	/// return value and the shared arrays rather than through instance state.
	/// </summary>
	internal static class modReports
	{

		/// <summary>
		/// Appends the method-specific cluster columns in two passes over the same method value.
		/// The first pass picks how many columns to add and sizes both arrays. The second pass
		/// writes them at numBaseSummaryFields + 1 onward. The column counts set in the first
		/// switch must match the number of blocks written in the second, or writes land past the
		/// resized end.
		/// </summary>
		private static void DefineSummaryClusterDetectionFields(ClusterAnalysisMethod clusterDetectionAlgorithm, ref int numClusterSummaryFields, ref DataField[] theOutputFields, int numFieldsTotal, ref DataFieldOtherInfo[] theOutputFieldsOtherInfo, int numBaseSummaryFields)
		{
			// The seven scan methods get 13 columns, the three Cusum variants and both
			// moving-average methods get 9, and SpatialMultinomial gets 0. Any other value leaves
			// numClusterSummaryFields as the caller passed it.
			switch (clusterDetectionAlgorithm)
			{
				case ClusterAnalysisMethod.SpaceTimePermutation:
				case ClusterAnalysisMethod.SpaceTimePoisson:
				case ClusterAnalysisMethod.TemporalPoisson:
				case ClusterAnalysisMethod.SpaceTimeUniform:
				case ClusterAnalysisMethod.TemporalUniform:
				case ClusterAnalysisMethod.TemporalMultinomial:
				case ClusterAnalysisMethod.SpaceTimeMultinomial:
					if (clusterDetectionAlgorithm == ClusterAnalysisMethod.TemporalMultinomial || clusterDetectionAlgorithm == ClusterAnalysisMethod.SpaceTimeMultinomial)
					{
						numClusterSummaryFields = 13;
					}
					else
					{
						numClusterSummaryFields = 13; // Same for Permutation, Poisson, and Uniform
					}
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
					numClusterSummaryFields = 0;
					break;
			}
			
			// Both arrays end up with length numFieldsTotal + numClusterSummaryFields + 1. For
			// example, numFieldsTotal 20 with 13 cluster columns gives length 34, so indices 0 to
			// 33 are usable. Array.Resize keeps existing elements up to the new length.
			Array.Resize<TorroTec.DataField>(ref theOutputFields, numFieldsTotal + numClusterSummaryFields + 1);
			Array.Resize<DataFieldOtherInfo>(ref theOutputFieldsOtherInfo, numFieldsTotal + numClusterSummaryFields + 1);

			// The resize above has already run before this switch, so an unlisted method value
			// throws only after the arrays have changed size.
			switch (clusterDetectionAlgorithm)
			{
				case ClusterAnalysisMethod.SpaceTimePermutation:
				case ClusterAnalysisMethod.SpaceTimePoisson:
				case ClusterAnalysisMethod.TemporalPoisson:
				case ClusterAnalysisMethod.SpaceTimeUniform:
				case ClusterAnalysisMethod.TemporalUniform:
				case ClusterAnalysisMethod.TemporalMultinomial:
				case ClusterAnalysisMethod.SpaceTimeMultinomial:
					// These locals are declared in the first switch section but are in scope for
					// the whole switch block, so the Cusum section below reuses them. Every block
					// assigns all of them before each call.
					int outputIndexLocal1, fieldLengthLocal, columnWidth;
					string dbNameLocal, dbTypeLocal, columnHeadingLocal, formatLocal;
					string columnStatusScreenLocal, columnStatusPrinterLocal, columnStatusExportLocal;
					bool calculateColumnWidth;
					string columnAlignment;
					int columnTotalsType;
					bool exportAsDefinition;

					//report file name
					outputIndexLocal1 = numBaseSummaryFields + 1;
					// Slot numBaseSummaryFields + 1 holds the report name. It is hidden on screen
					// and printer but still exported.
					dbNameLocal = "ReportName";
					fieldLengthLocal = 100;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.ReportName;
					formatLocal = "";
					columnStatusScreenLocal = "HIDDEN";
					columnStatusPrinterLocal = "HIDDEN";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					// Every local is set again before each call, so anything a call writes back
					// through its ref parameters cannot carry over into the next column's
					// definition.
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//Cluster number
					outputIndexLocal1 = numBaseSummaryFields + 2;
					// Slot + 2, an integer column of length 5 that can be hidden on screen and
					// printer.
					dbNameLocal = "ClustNum";
					fieldLengthLocal = 5;
					dbTypeLocal = TorroTec.FieldTypes.Integer_;
					columnHeadingLocal = TorroTec_Resources.Resources.ClusterNumber;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);


					//Recurrence Interval
					outputIndexLocal1 = numBaseSummaryFields + 3;
					dbNameLocal = "Rec_Interv";
					fieldLengthLocal = 64;
					dbTypeLocal = TorroTec.FieldTypes.Double_;
					columnHeadingLocal = TorroTec_Resources.Resources.RecurrenceInterval;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);
					
					//p-value
					outputIndexLocal1 = numBaseSummaryFields + 4;
					dbNameLocal = "pvalue";
					fieldLengthLocal = 6;
					dbTypeLocal = TorroTec.FieldTypes.Double_;
					columnHeadingLocal = TorroTec_Resources.Resources.PValue;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					// pvalue is the only column in this method given columnTotalsType -1. Its
					// neighbours use 0, and ExpLoc through CoordY use 2.
					columnTotalsType = -1;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);


					//Dates of cluster/period
					outputIndexLocal1 = numBaseSummaryFields + 5;
					// ClustDates, ObsLoc, ExpLoc, NumLocs, Radius, CoordX and CoordY pass
					// exportAsDefinition false. The other six scan columns pass true.
					dbNameLocal = "ClustDates";
					fieldLengthLocal = 200;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.ClusterDates;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "L";
					columnTotalsType = 0;
					exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);


					//Start Date
					outputIndexLocal1 = numBaseSummaryFields + 6;
					// StartDate and EndDate (slots + 6 and + 7) are Date_ columns that are hidden
					// on screen and printer and marked NO_EXPORT, unlike every other column in
					// this block.
					dbNameLocal = "StartDate";
					fieldLengthLocal = 15;
					dbTypeLocal = TorroTec.FieldTypes.Date_;
					columnHeadingLocal = TorroTec_Resources.Resources.StartDate;
					formatLocal = "";
					columnStatusScreenLocal = "HIDDEN";
					columnStatusPrinterLocal = "HIDDEN";
					columnStatusExportLocal = "NO_EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "L";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);


					//End Date
					outputIndexLocal1 = numBaseSummaryFields + 7;
					dbNameLocal = "EndDate";
					fieldLengthLocal = 15;
					dbTypeLocal = TorroTec.FieldTypes.Date_;
					columnHeadingLocal = TorroTec_Resources.Resources.EndDate;
					formatLocal = "";
					columnStatusScreenLocal = "HIDDEN";
					columnStatusPrinterLocal = "HIDDEN";
					columnStatusExportLocal = "NO_EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "L";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					// Observed for Cluster or Locations for other detection method
					outputIndexLocal1 = numBaseSummaryFields + 8;
					// ObsLoc and ExpLoc are Numeric columns of length 10, so they are not limited
					// to whole numbers the way the Integer_ columns are.
					dbNameLocal = "ObsLoc";
					fieldLengthLocal = 10;
					dbTypeLocal = TorroTec.FieldTypes.Numeric;
					columnHeadingLocal = TorroTec_Resources.Resources.NumberObserved;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//Expected for Cluster or Locations for other detection method
					outputIndexLocal1 = numBaseSummaryFields + 9;
					dbNameLocal = "ExpLoc";
					fieldLengthLocal = 10;
					dbTypeLocal = TorroTec.FieldTypes.Numeric;
					columnHeadingLocal = TorroTec_Resources.Resources.NumberExpected;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					// ExpLoc, NumLocs, Radius, CoordX and CoordY all use columnTotalsType 2.
					columnTotalsType = 2;
					exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//numLocations
					outputIndexLocal1 = numBaseSummaryFields + 10;
					dbNameLocal = "NumLocs";
					fieldLengthLocal = 10;
					dbTypeLocal = TorroTec.FieldTypes.Integer_;
					columnHeadingLocal = TorroTec_Resources.Resources.NumberOfLocations;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 2;
					exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//Cluster Radius
					outputIndexLocal1 = numBaseSummaryFields + 11;
					dbNameLocal = "Radius";
					fieldLengthLocal = 10;
					dbTypeLocal = TorroTec.FieldTypes.Double_;
					columnHeadingLocal = TorroTec_Resources.Resources.Radius;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 2;
					exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//X coords
					outputIndexLocal1 = numBaseSummaryFields + 12;
					dbNameLocal = "CoordX";
					fieldLengthLocal = 10;
					dbTypeLocal = TorroTec.FieldTypes.Double_;
					// X and Y use literal headings rather than resource strings, so they read the
					// same in every language.
					columnHeadingLocal = "X";
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 2;
					exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);
					
					//Y coords
					outputIndexLocal1 = numBaseSummaryFields + 13;
					dbNameLocal = "CoordY";
					fieldLengthLocal = 10;
					dbTypeLocal = TorroTec.FieldTypes.Double_;
					columnHeadingLocal = "Y";
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 2;
					exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					break;
				// The Cusum and moving-average methods share one nine-column layout at + 1 to + 9,
				// which matches the count of 9 set for them in the first switch.
				case ClusterAnalysisMethod.CusumMild:
				case ClusterAnalysisMethod.CusumMedium:
				case ClusterAnalysisMethod.CusumUltra:
				case ClusterAnalysisMethod.MovingAverage:
				case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
					//Code for analysis
					outputIndexLocal1 = numBaseSummaryFields + 1;
					dbNameLocal = "ClustCode";
					// ClustCode and ClustDesc are Text columns of length 255, and both are
					// exported with exportAsDefinition true.
					fieldLengthLocal = 255;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.ClusterCode;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//Cluster description
					outputIndexLocal1 = numBaseSummaryFields + 2;
					dbNameLocal = "ClustDesc";
					fieldLengthLocal = 255;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.ClusterDescription;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//Period total
					outputIndexLocal1 = numBaseSummaryFields + 3;
					// Per_total, Mean, StdDev, NumStdDev, CUSUM and EWMA are all Text columns of
					// length 200, so their values are carried as text rather than as numeric
					// types.
					dbNameLocal = "Per_total";
					fieldLengthLocal = 200;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.PeriodTotal;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//Mean
					outputIndexLocal1 = numBaseSummaryFields + 4;
					dbNameLocal = "Mean";
					fieldLengthLocal = 200;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.Mean;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//Standard Deviation
					outputIndexLocal1 = numBaseSummaryFields + 5;
					dbNameLocal = "StdDev";
					fieldLengthLocal = 200;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.StandardDeviation;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);


					//Num stdev
					outputIndexLocal1 = numBaseSummaryFields + 6;
					dbNameLocal = "NumStdDev";
					fieldLengthLocal = 200;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.StandardDeviationsAboveTheMean;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//CUSUM
					outputIndexLocal1 = numBaseSummaryFields + 7;
					dbNameLocal = "CUSUM";
					fieldLengthLocal = 200;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					// The CUSUM and EWMA columns are written for all five methods in this group
					// and use literal headings.
					columnHeadingLocal = "CUSUM";
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//EWMA
					outputIndexLocal1 = numBaseSummaryFields + 8;
					dbNameLocal = "EWMA";
					fieldLengthLocal = 200;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = "EWMA";
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "C";
					columnTotalsType = 0;
					exportAsDefinition = true;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);

					//Dates of cluster/period
					outputIndexLocal1 = numBaseSummaryFields + 9;
					// Same settings as the scan block's ClustDates, but placed at slot + 9 here
					// instead of + 5. It is the only column in this group with exportAsDefinition
					// false.
					dbNameLocal = "ClustDates";
					fieldLengthLocal = 200;
					dbTypeLocal = TorroTec.FieldTypes.Text;
					columnHeadingLocal = TorroTec_Resources.Resources.ClusterDates;
					formatLocal = "";
					columnStatusScreenLocal = "HIDABLE";
					columnStatusPrinterLocal = "NOTFIXED_HIDABLE";
					columnStatusExportLocal = "EXPORT";
					calculateColumnWidth = true;
					columnAlignment = "L";
					columnTotalsType = 0;
					exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal1, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreenLocal, ref columnStatusPrinterLocal, ref columnStatusExportLocal, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);
					break;

				// With a count of 0 the resize above added only one slot beyond numFieldsTotal,
				// and nothing is written.
				case ClusterAnalysisMethod.SpatialMultinomial:
					// No additional columns for Spatial Multinomial test
					break;
				default:
					// Reached for any method value not listed in either switch.
					throw new ArgumentException("Unknown Analysis Method");
			}
		}

		/// <summary>
		/// Defines the count columns that start at firstSummaryColumnIndex, one per category of the
		/// chosen summary variable. A date variable gives 201 slots built from the start date and
		/// interval. The age field gives age-group slots. Any other variable takes its headings
		/// from theSummaryColumnHeadings. Every slot is an Integer_ column of length 5 named
		/// "COLUMN" plus its offset. columnStatusScreen and columnStatusPrinter are ref, so the
		/// caller sees the last slot's values afterwards. columnStatusExport is passed by value, so
		/// assignments to it stay inside this method.
		/// </summary>
		private static void DefineSummaryColumns(int analysisSummaryColumnVariable, System.DateTime theStartDate, System.DateTime theEndDate, string theTimeInterval, ref string columnStatusScreen, ref string columnStatusPrinter, string columnStatusExport, int firstSummaryColumnIndex, ref DataField[] theOutputFields, ref DataFieldOtherInfo[] theOutputFieldsOtherInfo, DataField[] theLabDataFields, string[] theSummaryColumnHeadings)
		{
			// Each loop iteration resets this flag to false, so it only becomes true for the
			// Unknown and Other slots that set it.
			bool calculateColumnWidth = false;
			string columnHeadingLocal = string.Empty;
			// No summary variable: both arrays are cut to length firstSummaryColumnIndex, which
			// drops any slots from that index on, and no columns are defined.
			if (analysisSummaryColumnVariable == modAnalysisRoutines.NoneOptionValue)
			{
				Array.Resize<TorroTec.DataField>(ref theOutputFields, firstSummaryColumnIndex);
				Array.Resize<DataFieldOtherInfo>(ref theOutputFieldsOtherInfo, firstSummaryColumnIndex);
				return;
			}
			else if (theLabDataFields[analysisSummaryColumnVariable].dbType == TorroTec.FieldTypes.Date_)
			{
				int differenceBetweenDates;
				// DateTime.MinValue is treated as no date. If either bound is missing, the layout
				// falls back to one dated column starting today.
				if ((theStartDate != System.DateTime.MinValue) && (theEndDate != System.DateTime.MinValue))
				{
					// DateDiff counts interval boundaries between the dates, and adding 1 makes
					// the range inclusive. For example, a start and end nine days apart with
					// interval "d" give 9 + 1 = 10 dated columns.
					differenceBetweenDates = (int)(DateAndTime.DateDiff(theTimeInterval, theStartDate, theEndDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L);
				}
				else
				{
					differenceBetweenDates = 1;
					theStartDate = DateTime.Now.Date;
				}
				// Counts above 200 become 199, so dated headings run through slot 199 at most and
				// slot 200 keeps the Other heading in that case.
				if (differenceBetweenDates > 200)
				{
					differenceBetweenDates = 199;
				}
				// Only monthly intervals get a floor. Fewer than 12 months is raised to 12, so a
				// monthly layout always shows at least twelve month columns. The "yyyy" case
				// changes nothing.
				switch (theTimeInterval)
				{
					case "m":
						if (differenceBetweenDates < 12)
						{
							differenceBetweenDates = 12;
						}
						break;
					case "yyyy":
						break;
				}
				// Always defines 201 slots (0 to 200) regardless of the date range. Slots with no
				// category are hidden rather than left out.
				for (int i = 0; i <= 200; i++)
				{
					// Defaults for a visible count column. The branches below override them for
					// Unknown, Other and unused slots.
					columnStatusScreen = string.Empty;
					columnStatusPrinter = "NOTFIXED";
					columnStatusExport = "EXPORT";
					calculateColumnWidth = false;

					switch (i)
					{
						case 0:
							// Slot 0 is Unknown. It is hidden on screen and printer but marked
							// EXPORTABLE, unlike the other slots, which use EXPORT or NO_EXPORT.
							columnStatusScreen = "HIDDEN";
							columnStatusPrinter = "HIDDEN";
							columnStatusExport = "EXPORTABLE";
							// unknown
							columnHeadingLocal = TorroTec_Resources.Resources.Unknown;
							break;
						default:
							// Slot i holds the (i − 1)th interval after theStartDate. Slot 1 is
							// the start interval itself.
							if ((i >= 1) && (i <= differenceBetweenDates))
							{
								DateTime nextIntervalDate;
								switch (theTimeInterval)
								{
									case "d":
										nextIntervalDate = theStartDate.AddDays(i - 1);
										// Only the first daily column carries the year, as in
										// "d-MMM-yy". Later columns use "d-MMM" to save width.
										columnHeadingLocal = (i == 1) ? nextIntervalDate.ToInvarientString("d-MMM-yy") : nextIntervalDate.ToInvarientString("d-MMM");
										break;
									case "w":
										// Weekly headings come from Week for the date 7 × (i − 1)
										// days after the start, asking for digits only.
										columnHeadingLocal = modAnalysisRoutines.Week(theStartDate.AddDays((i - 1) * 7), returnDigitsOnly: true);
										break;
									case "m":
										// With 12 or fewer months, the heading for slot i is the
										// ith entry of Globals.s_monthNames, whatever month
										// theStartDate falls in. Longer ranges switch to
										// month/year headings counted from the start.
										if (differenceBetweenDates <= 12)
										{
											columnHeadingLocal = Globals.s_monthNames[i].abbreviation;
										}
										else
										{
											columnHeadingLocal = (theStartDate.AddMonths(i - 1)).ToInvarientString("M/yy");
										}
										break;
									case "q":
										// Quarterly headings come from Quarter applied to the
										// start date moved forward i − 1 quarters with DateAdd.
										columnHeadingLocal = modAnalysisRoutines.Quarter(DateAndTime.DateAdd(theTimeInterval, (i - 1), theStartDate), true);
										break;
									case "yyyy":
										columnHeadingLocal = (theStartDate.AddYears(i - 1)).ToInvarientString("yyyy");
										break;
								}
							}
							else if (i == 200)
							{
								// Other
								columnHeadingLocal = TorroTec_Resources.Resources.Other;
								// The Other slot is the only dated-layout slot with
								// calculateColumnWidth true, and it can be hidden on screen and
								// printer.
								columnStatusScreen = "HIDABLE";
								columnStatusPrinter = "NOTFIXED_HIDABLE";
								columnStatusExport = "EXPORT";
								calculateColumnWidth = true;
							}
							else
							{
								// Slots past the date range stay defined but are hidden, get no
								// heading and are not exported.
								columnStatusScreen = "HIDDEN";
								columnStatusPrinter = "HIDDEN";
								columnStatusExport = "NO_EXPORT";
								columnHeadingLocal = string.Empty;
							}
							break;
					}
					
					// For example, with firstSummaryColumnIndex 30, slot 7 is written at index 30
					// + 7 = 37 with the database name "COLUMN7".
					int outputIndexLocal = firstSummaryColumnIndex + i;
					string dbNameLocal = "COLUMN" + i;
					int fieldLengthLocal = 5;
					string dbTypeLocal = TorroTec.FieldTypes.Integer_;
					string formatLocal = "";
					string columnAlignment = "R";
					int columnTotalsType = 0;
					bool exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreen, ref columnStatusPrinter, ref columnStatusExport, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);
				}
			}
			else if (theLabDataFields[analysisSummaryColumnVariable].dbName == TorroTec.CommonFields.Origin.Age)
			{
				// The number of slots comes from the upper bound of theSummaryColumnHeadings, but
				// the headings themselves come from the fixed TorroTec.AgeGroups constants, not
				// from the array.
				for (int i = 0, loopTo = Information.UBound(theSummaryColumnHeadings, 1); i <= loopTo; i++)
				{
					columnStatusScreen = string.Empty;
					columnStatusPrinter = "NOTFIXED";
					columnStatusExport = "EXPORT";
					calculateColumnWidth = false;

					// Slot 0 is Unknown and slots 1 to 11 are the age bands from under one to 85
					// and older. Unlike the date layout, Unknown stays visible here.
					switch (i)
					{
						case 0: // unknown
							columnHeadingLocal = TorroTec_Resources.Resources.Unknown;
							break;
						case 1:
							columnHeadingLocal = TorroTec.AgeGroups.LessThanOne;
							break;
						case 2:
							columnHeadingLocal = TorroTec.AgeGroups._01_04;
							break;
						case 3:
							columnHeadingLocal = TorroTec.AgeGroups._05_14;
							break;
						case 4:
							columnHeadingLocal = TorroTec.AgeGroups._15_24;
							break;
						case 5:
							columnHeadingLocal = TorroTec.AgeGroups._25_34;
							break;
						case 6:
							columnHeadingLocal = TorroTec.AgeGroups._35_44;
							break;
						case 7:
							columnHeadingLocal = TorroTec.AgeGroups._45_54;
							break;
						case 8:
							columnHeadingLocal = TorroTec.AgeGroups._55_64;
							break;
						case 9:
							columnHeadingLocal = TorroTec.AgeGroups._65_74;
							break;
						case 10:
							columnHeadingLocal = TorroTec.AgeGroups._75_84;
							break;
						case 11:
							columnHeadingLocal = TorroTec.AgeGroups.EightyFiveAndOlder;
							break;
						default:
							// Any slot beyond 11, up to the array's upper bound, is hidden, has no
							// heading and is not exported.
							columnStatusScreen = "HIDDEN";
							columnStatusPrinter = "HIDDEN";
							columnStatusExport = "NO_EXPORT";
							columnHeadingLocal = string.Empty;
							break;
					}
					
					int outputIndexLocal = firstSummaryColumnIndex + i;
					string dbNameLocal = "COLUMN" + i.ToString();
					int fieldLengthLocal = 5;
					string dbTypeLocal = TorroTec.FieldTypes.Integer_;
					string formatLocal = "";
					string columnAlignment = "R";
					int columnTotalsType = 0;
					bool exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreen, ref columnStatusPrinter, ref columnStatusExport, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);
				}
			}
			else
			{
				// The general layout takes one slot per element of theSummaryColumnHeadings, from
				// 0 up to its upper bound.
				for (int i = 0, loopTo1 = Information.UBound(theSummaryColumnHeadings, 1); i <= loopTo1; i++)
				{
					columnStatusScreen = string.Empty;
					columnStatusPrinter = "NOTFIXED";
					columnStatusExport = "EXPORT";
					calculateColumnWidth = false;

					switch (i)
					{
						// Slot 0 always gets the Unknown heading and a calculated width, whatever
						// the array holds at index 0.
						case 0: // "unknown"
							columnHeadingLocal = TorroTec_Resources.Resources.Unknown;
							columnStatusScreen = "HIDABLE";
							calculateColumnWidth = true;
							break;
						// Slot 200 gets the Other heading only if the array's upper bound reaches
						// 200. Shorter arrays never produce an Other column.
						case 200: // "other"
							columnHeadingLocal = TorroTec_Resources.Resources.Other;
							columnStatusScreen = "HIDABLE";
							columnStatusPrinter = "NOTFIXED_HIDABLE";
							calculateColumnWidth = true;
							break;
						default:
							// A heading of a single tab character marks an empty slot, which is
							// hidden, has no heading and is not exported.
							if (theSummaryColumnHeadings[i] == "\t")
							{
								columnStatusScreen = "HIDDEN";
								columnStatusPrinter = "HIDDEN";
								columnStatusExport = "NO_EXPORT";
								columnHeadingLocal = string.Empty;
							}
							else
							{
								columnHeadingLocal = theSummaryColumnHeadings[i];
							}
							break;
					}
					
					int outputIndexLocal = firstSummaryColumnIndex + i;
					string dbNameLocal = "COLUMN" + i.ToString();
					int fieldLengthLocal = 5;
					string dbTypeLocal = TorroTec.FieldTypes.Integer_;
					string formatLocal = "";
					string columnAlignment = "R";
					int columnTotalsType = 0;
					bool exportAsDefinition = false;
					MakeOutputFieldDefinition(ref outputIndexLocal, ref theOutputFields, ref theOutputFieldsOtherInfo, ref dbNameLocal, ref fieldLengthLocal, ref dbTypeLocal, ref columnHeadingLocal, ref formatLocal, ref columnStatusScreen, ref columnStatusPrinter, ref columnStatusExport, ref calculateColumnWidth, ref columnAlignment, ref columnTotalsType, ref exportAsDefinition);
				}
			}
		}

		/// <summary>
		/// Returns, through its ref parameters, a drug count and the character length of the
		/// longest drug profile printed as codes separated by spaces. The data comes either from
		/// every primary profile in Globals or from the current profile's drug list.
		/// </summary>
		private static void GetNumProfileDrugs(ref int numProfileDrugsTemp, ref int profileLongLengthMax, int[] theProfileDrugsTotalCurrent)
		{
			// Get number of antibiotics in current profile
			string theProfileDrugString;

			// Profile number 0 scans all primary profiles. The count becomes the largest
			// per-profile drug count, and the length becomes the longest profile.
			if (Globals.s_currentProfileNumber == 0)
			{
				numProfileDrugsTemp = 0;
				// Each index of s_numProfileDrugsPrimary is a profile. Its drugs sit in
				// s_profileDrugs at columns 1 through that count, and each entry is an index into
				// s_labDrugs.
				for (int antibioticLoop = 0, loopTo = Information.UBound(Globals.s_numProfileDrugsPrimary, 1); antibioticLoop <= loopTo; antibioticLoop++)
				{
					if (Globals.s_numProfileDrugsPrimary[antibioticLoop] > numProfileDrugsTemp)
					{
						numProfileDrugsTemp = Globals.s_numProfileDrugsPrimary[antibioticLoop];
					}
					int tempProfileLongLength = 0;
					theProfileDrugString = string.Empty;
					for (int antibioticLoop2 = 1, loopTo1 = Globals.s_numProfileDrugsPrimary[antibioticLoop]; antibioticLoop2 <= loopTo1; antibioticLoop2++)
					{
						// Each code adds its length plus one for the space after it. For example,
						// the codes "AMP" and "GEN" give 3 + 1 + 3 + 1 = 8.
						tempProfileLongLength = tempProfileLongLength + Strings.Len(Globals.s_labDrugs[Globals.s_profileDrugs[antibioticLoop, antibioticLoop2]].DrugCodeDisplay) + 1;
						theProfileDrugString = (((theProfileDrugString + Globals.s_labDrugs[Globals.s_profileDrugs[antibioticLoop, antibioticLoop2]].DrugCodeDisplay) + " "));
					}
					// The running maximum starts from the value the caller passed in, so a larger
					// incoming profileLongLengthMax is kept.
					if (tempProfileLongLength > profileLongLengthMax)
					{
						profileLongLengthMax = tempProfileLongLength;
					}
				}
			}
			else
			{
				// For a chosen profile, the drug list is read from index 1, so the count equals
				// the array's upper bound and element 0 is not read.
				numProfileDrugsTemp = (Information.UBound(theProfileDrugsTotalCurrent, 1));
				int tempProfileLongLength = 0;
				theProfileDrugString = string.Empty;
				for (int antibioticLoop = 1, loopTo2 = Information.UBound(theProfileDrugsTotalCurrent, 1); antibioticLoop <= loopTo2; antibioticLoop++)
				{
					tempProfileLongLength = tempProfileLongLength + Strings.Len(Globals.s_labDrugs[theProfileDrugsTotalCurrent[antibioticLoop]].DrugCodeDisplay) + 1;
					theProfileDrugString = (((theProfileDrugString + Globals.s_labDrugs[theProfileDrugsTotalCurrent[antibioticLoop]].DrugCodeDisplay) + " "));
				}
				// This path replaces the incoming profileLongLengthMax outright instead of taking
				// the larger value.
				profileLongLengthMax = tempProfileLongLength;
			}
			// The result is capped at 255 on both paths.
			profileLongLengthMax = System.Math.Min(profileLongLengthMax, 255);
		}

		/// <summary>
		/// Gives the display length for a field: 10 for dates, a width based on the Unknown label
		/// for the age field, and the stored dbLength otherwise, doubled on two-byte systems.
		/// </summary>
		private static int GetFieldLength(DataField theDataField)
		{
			int GetFieldLengthRet;
			if (theDataField.dbType == TorroTec.FieldTypes.Date_)
			{
				// Dates always get 10 and are not doubled on two-byte systems.
				GetFieldLengthRet = 10;
			}
			else if (theDataField.dbName == TorroTec.CommonFields.Origin.Age)
			{
				// The age width starts from the length of the localized Unknown label and is
				// doubled on two-byte systems before the floor is applied.
				int tempColWidthAge = Strings.Len(TorroTec_Resources.Resources.Unknown);
				if (Globals.s_twoByteSystem)
				{
					tempColWidthAge = tempColWidthAge * 2;
				}
				// The width has a floor of 10. For example, a 7-character label gives 10, while
				// the same label on a two-byte system gives 14.
				GetFieldLengthRet = (int)Conversion.Val((tempColWidthAge < 10) ? (object)10 : tempColWidthAge);
			}
			else
			{
				// Other fields use their declared dbLength, doubled on two-byte systems.
				GetFieldLengthRet = theDataField.dbLength;
				if (Globals.s_twoByteSystem)
				{
					GetFieldLengthRet = GetFieldLengthRet * 2;
				}
			}

			return GetFieldLengthRet;
		}
	}

}
