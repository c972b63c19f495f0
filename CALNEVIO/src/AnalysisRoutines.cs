/*
 * Builds the counts behind a two-antibiotic scatterplot, fits an optional least-squares line,
 * defines export column names and runs a quick filter of data files into a new SQLite database.
 * ScattIn is called once per isolate record. It adds one point to the s_nxy grid and, when
 * allowed, adds the point's x and y to the shared running sums. ScattOut reads those sums after
 * the last record to set the slope, intercept and R. Neither method resets the shared totals, so
 * they keep growing across calls until other code clears them. FilterDataFiles fills the global
 * analysis settings and then hands control to BeginAnalysis.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using Microsoft.VisualBasic;
using TorroTec;
using static CALNEVIO.Globals;

namespace CALNEVIO
{
	internal static partial class modAnalysisRoutines
	{
		internal class ScatterplotAnalysisRoutines
		{
			/// <summary>
			/// Handles one record. It picks the X- and Y-axis antibiotic results, turns each into a
			/// grid index, increments s_nxy and s_graphTot, and in value mode may add the pair to
			/// the regression sums.
			/// </summary>
			public static void ScattIn(SQLiteDataReader reader)
			{
				// The test methods are used both as indexes into s_mic, which chooses how a value
				// becomes an index, and directly, where method 0 keeps values on a linear scale.
				int antibiotic2TestMethod = (int)s_analysisLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod;
				int antibioitc3TestMethod = (int)s_analysisLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod;
				float antibiotic2Result;
				string result2String = string.Empty;
				float antibiotic3Result;
				string result3String = string.Empty;
				float x;
				float y;
				int x2Index = 0;
				int y2Index = 0;
				// Without expert interpretations, the raw result is read from the reader column of
				// the lab drug. If that drug is absent from the file, the result is 0, and a 0
				// later excludes the record from every count.
				if (!s_analysisOptions.UseExpertInterpretations)
				{
					if (s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].DrugFoundInFile)
					{
						result2String = DatabaseHelper.NullSafeString(reader[s_labDrugs[s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].DrugNumber].DrugCodeComplete]);
						// The string is passed by ref, so GetDrugResultValue may rewrite it. The
						// later search for '>' and '<' sees that rewritten text.
						antibiotic2Result = GetDrugResultValue(ref result2String, s_analysisLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod);
					}
					else
					{
						result2String = string.Empty;
						antibiotic2Result = 0f;
					}
					if (s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].DrugFoundInFile)
					{
						result3String = DatabaseHelper.NullSafeString(reader[s_labDrugs[s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].DrugNumber].DrugCodeComplete]);
						antibiotic3Result = GetDrugResultValue(ref result3String, s_analysisLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod);
					}
					else
					{
						result3String = string.Empty;
						antibiotic3Result = 0f;
					}
				}
				else
				{
					// With expert interpretations, the value and string already stored on the
					// current lab drug entries are used, and the reader is not touched.
					antibiotic2Result = s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestResultValue;
					antibiotic3Result = s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestResultValue;
					result2String = s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestResultString;
					result3String = s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestResultString;
				}
				if (!Globals.Analysis.ScatterPlotQualitative)
				{
					// Any nonzero pair sets the flag, negative values included, while only a
					// strictly positive pair is plotted below.
					if (antibiotic2Result != 0f && antibiotic3Result != 0f)
					{
						s_scatterPlotBothDrugsTested = true;
					}
					if (antibiotic2Result > 0f && antibiotic3Result > 0f)
					{
						switch (s_mic[antibiotic2TestMethod])
						{
							// The value is capped at NumBarsHistogram[0] + 5 and then shifted down
							// by 5. For example, with NumBarsHistogram[0] = 30, a value of 40 is
							// capped to 35 and gives index 30, while 18.4 gives 13.
							case 0:
								{
									float antibiotic2ResultScatterPlot2;
									if (antibiotic2Result > s_analysisOptions.NumBarsHistogram[0] + 5)
									{
										antibiotic2ResultScatterPlot2 = s_analysisOptions.NumBarsHistogram[0] + 5;
									}
									else
									{
										antibiotic2ResultScatterPlot2 = antibiotic2Result;
									}
									// Math.Round uses banker's rounding by default, so 17.5 - 5 =
									// 12.5 rounds to index 12, not 13.
									x2Index = (int)Math.Round(antibiotic2ResultScatterPlot2 - 5f);
									break;
								}
							case 1:
								x = antibiotic2Result;
								// Here the index is not computed from the value directly;
								// FindNearestAcceptibleMicIndex maps it.
								x2Index = FindNearestAcceptibleMicIndex(x);
								break;
						}
						switch (s_mic[antibioitc3TestMethod])
						{
							case 0:
								{
									float antibiotic3ResultScatterPlot2;
									if (antibiotic3Result > s_analysisOptions.NumBarsHistogram[0] + 5)
									{
										antibiotic3ResultScatterPlot2 = s_analysisOptions.NumBarsHistogram[0] + 5;
									}
									else
									{
										antibiotic3ResultScatterPlot2 = antibiotic3Result;
									}
									y2Index = (int)Math.Round(antibiotic3ResultScatterPlot2 - 5f);
									break;
								}
							case 1:
								y = antibiotic3Result;
								y2Index = FindNearestAcceptibleMicIndex(y);
								break;
						}
						// Each plotted record adds exactly one to one cell of the grid and one to
						// s_graphTot, so the grid cells always add up to s_graphTot for the
						// records handled here.
						s_nxy[x2Index, y2Index]++;
						s_graphTot++;
						// A point enters the regression only if four things hold. The line is
						// requested. Neither result equals exactly 6 under test method 0. Neither
						// result string contains '>' or '<' where s_mic is 1. InStr returns a
						// 1-based position, or 0 when the character is not found.
						if (s_analysisOptions.RegressionLine && (antibiotic2TestMethod != 0 || antibiotic2Result != 6f) && (antibioitc3TestMethod != 0 || antibiotic3Result != 6f) && (s_mic[antibiotic2TestMethod] != 1 || !(Strings.InStr(result2String, ">", CompareMethod.Binary) > 0 || Strings.InStr(result2String, "<", CompareMethod.Binary) > 0)) && (s_mic[antibioitc3TestMethod] != 1 || !(Strings.InStr(result3String, ">", CompareMethod.Binary) > 0 || Strings.InStr(result3String, "<", CompareMethod.Binary) > 0)))
						{
							float xValueForRegression;
							// Method 0 values stay linear. Any other method is taken as log base
							// 2, so 8 becomes 3 and 0.5 becomes -1, which places doubling steps at
							// equal spacing.
							if (antibiotic2TestMethod == 0)
							{
								xValueForRegression = antibiotic2Result;
							}
							else
							{
								xValueForRegression = (float)(Math.Log(antibiotic2Result) / Math.Log(2.0));
							}
							float yValueForRegression;
							if (antibioitc3TestMethod == 0)
							{
								yValueForRegression = antibiotic3Result;
							}
							else
							{
								yValueForRegression = (float)(Math.Log(antibiotic3Result) / Math.Log(2.0));
							}
							// These running sums are all ScattOut needs; individual points are
							// never stored. Because they are floats, very large counts lose
							// precision.
							s_sumy += yValueForRegression;
							s_sumy2 = (float)(s_sumy2 + Math.Pow(yValueForRegression, 2.0));
							s_sumx += xValueForRegression;
							s_sumx2 = (float)(s_sumx2 + Math.Pow(xValueForRegression, 2.0));
							s_sumxy += xValueForRegression * yValueForRegression;
							s_regressTot++;
						}
					}
				}
				else if (antibiotic2Result != 0f && antibiotic3Result != 0f)
				{
					// Category mode uses the expert or the raw interpretation code, matching the
					// same option that chose the result source above.
					string antibiotic2InterpretationPreferenceAdjusted = s_analysisOptions.UseExpertInterpretations ? s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestInterpretationExpert : s_analysisCurrentLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestInterpretationRaw;
					string antibiotic3InterpretationPreferenceAdjusted = s_analysisOptions.UseExpertInterpretations ? s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestInterpretationExpert : s_analysisCurrentLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestInterpretationRaw;
					// Where s_mic is 0, R, R? and NS give index 1 and S or S? give 3; otherwise
					// the order is reversed. I, I?, SDD and SDD? give 2 either way.
					if (s_mic[antibiotic2TestMethod] == 0)
					{
						switch (antibiotic2InterpretationPreferenceAdjusted ?? "")
						{
							case "NS":
							case "R?":
							case "R":
								x2Index = 1;
								break;
							case "I?":
							case "SDD":
							case "SDD?":
							case "I":
								x2Index = 2;
								break;
							case "S?":
							case "S":
								x2Index = 3;
								break;
						}
					}
					else
					{
						switch (antibiotic2InterpretationPreferenceAdjusted ?? "")
						{
							case "NS":
							case "R?":
							case "R":
								x2Index = 3;
								break;
							case "I?":
							case "SDD":
							case "SDD?":
							case "I":
								x2Index = 2;
								break;
							case "S?":
							case "S":
								x2Index = 1;
								break;
						}
					}
					if (s_mic[antibioitc3TestMethod] == 0)
					{
						switch (antibiotic3InterpretationPreferenceAdjusted ?? "")
						{
							case "NS":
							case "R?":
							case "R":
								y2Index = 1;
								break;
							case "I?":
							case "SDD":
							case "SDD?":
							case "I":
								y2Index = 2;
								break;
							case "S?":
							case "S":
								y2Index = 3;
								break;
						}
					}
					else
					{
						switch (antibiotic3InterpretationPreferenceAdjusted ?? "")
						{
							case "NS":
							case "R?":
							case "R":
								y2Index = 3;
								break;
							case "I?":
							case "SDD":
							case "SDD?":
							case "I":
								y2Index = 2;
								break;
							case "S?":
							case "S":
								y2Index = 1;
								break;
						}
					}
					// An unrecognised or null code leaves its index at 0, so the record is
					// skipped. Only cells 1 to 3 on each axis are filled in this mode.
					if (x2Index > 0 && y2Index > 0)
					{
						s_nxy[x2Index, y2Index]++;
						s_graphTot++;
					}
				}
			}
			/// <summary>
			/// Fits y = slope·x + intercept from the accumulated sums and sets R as the correlation
			/// coefficient. It does nothing in category mode, when no line was requested, or when
			/// no points qualified.
			/// </summary>
			public static void ScattOut()
			{
				if (s_analysisOptions.RegressionLine && !Globals.Analysis.ScatterPlotQualitative && s_regressTot != 0)
				{
					// These are the corrected sums Sxx, Syy and Sxy. For the points (1,2), (2,4)
					// and (3,6): n = 3, Σx = 6, Σx² = 14, Σy = 12, Σy² = 56, Σxy = 28. That gives
					// Sxx = 14 - 12 = 2, Syy = 56 - 48 = 8 and Sxy = 28 - 24 = 4.
					float xDiff = (float)(s_sumx2 - Math.Pow(s_sumx, 2.0) / s_regressTot);
					float yDiff = (float)(s_sumy2 - Math.Pow(s_sumy, 2.0) / s_regressTot);
					float xyDiff = s_sumxy - s_sumx * s_sumy / s_regressTot;
					// If all x values are effectively equal, the slope would divide by zero. Slope
					// and intercept are set to 0 instead, and R is set to 99, a value outside the
					// -1 to 1 range a correlation can take.
					if (Math.Abs(xDiff) < 1E-06)
					{
						s_regressionSlope = 0f;
						s_yIntercept = 0f;
						R = 99f;
						return;
					}
					// With the example sums, the slope is Sxy / Sxx = 4 / 2 = 2.
					s_regressionSlope = xyDiff / xDiff;
					// If the y values are constant, R would divide by zero, so R is set to the
					// same 99 as above. The slope is still kept.
					if (Math.Abs(yDiff) < 1E-06)
					{
						R = 99f;
					}
					else
					{
						// With the example sums, R = 4 / (√2 · √8) = 4 / 4 = 1, a perfect positive
						// fit.
						R = (float)(xyDiff / (Math.Sqrt(xDiff) * Math.Sqrt(yDiff)));
					}
					// The intercept is mean y minus slope times mean x. For the example, 4 - 2 · 2
					// = 0.
					s_yIntercept = s_sumy / s_regressTot - s_regressionSlope * s_sumx / s_regressTot;
				}
			}
		}

		/// <summary>
		/// Signature for reporting that an analysis or other run has finished, with its final
		/// count.
		/// </summary>
		public delegate void ReportCompletionEventHandler(bool analyzingData, long total);

		/// <summary>
		/// Signature for reporting progress text together with a running count.
		/// </summary>
		public delegate void ReportProgressEventHandler(bool analyzingData, string progressMessage, long progressCount);

		public delegate void ReportSaTScanProgressEventHandler(DateTime currentDate);

		public delegate void ReportSummaryProgressMessageEventHandler(string summaryProgressMessage);

		/// <summary>
		/// Date interval codes exposed as read-only strings; the private setters mean only this
		/// class can change them.
		/// </summary>
		public class DateVariableOptions
		{
			public static string Year { get; private set; } = "yyyy";

			public static string Month { get; private set; } = "m";

			public static string Week { get; private set; } = "w";

			public static string Day { get; private set; } = "d";

			public static string Quarter { get; private set; } = "q";
		}
	}

	/// <summary>
	/// Column header names for one surveillance export layout. Each property returns its own name
	/// as text, so a spelling change here changes the exported header.
	/// </summary>
	public class EARSNet_Headers_v4
	{
		public static string NationalRecordID { get; private set; } = "NationalRecordID";

		public static string SubjectCode { get; private set; } = "SubjectCode";

		public static string ReportingCountry { get; private set; } = "ReportingCountry";

		public static string Status { get; private set; } = "Status";

		public static string HealthTopic { get; private set; } = "HealthTopic";

		public static string DateUsedForStatistics { get; private set; } = "DateUsedForStatistics";

		public static string DataSource { get; private set; } = "DataSource";

		public static string AntimicrobialAgent { get; private set; } = "AntimicrobialAgent";

		public static string Age { get; private set; } = "Age";

		public static string DateOfHospitalisation { get; private set; } = "DateOfHospitalisation";

		public static string ZoneTestDiskLoad { get; private set; } = "ZoneTestDiskLoad";

		public static string ResultESBL { get; private set; } = "ResultESBL";

		public static string Gender { get; private set; } = "Gender";

		public static string HospitalId { get; private set; } = "HospitalId";

		public static string HospitalUnitType { get; private set; } = "HospitalUnitType";

		public static string IsolateId { get; private set; } = "IsolateId";

		public static string LaboratoryCode { get; private set; } = "LaboratoryCode";

		public static string Pathogen { get; private set; } = "Pathogen";

		public static string PatientId { get; private set; } = "PatientId";

		public static string PatientType { get; private set; } = "PatientType";

		public static string ResultCarbapenemase { get; private set; } = "ResultCarbapenemase";

		public static string GradSusceptibilitySign { get; private set; } = "GradSusceptibilitySign";

		public static string GradSIR { get; private set; } = "GradSIR";

		public static string GradValue { get; private set; } = "GradValue";

		public static string MICSusceptibilitySign { get; private set; } = "MICSusceptibilitySign";

		public static string MICSIR { get; private set; } = "MICSIR";

		public static string MICValue { get; private set; } = "MICValue";

		public static string ResultPbp2aAggl { get; private set; } = "ResultPbp2aAggl";

		public static string ResultPCRMec { get; private set; } = "ResultPCRMec";

		public static string ZoneSIR { get; private set; } = "ZoneSIR";

		public static string ZoneValue { get; private set; } = "ZoneValue";

		public static string Serotype { get; private set; } = "Serotype";

		public static string SIR { get; private set; } = "SIR";

		public static string Specimen { get; private set; } = "Specimen";

		public static string ReferenceGuidelinesSIR { get; private set; } = "ReferenceGuidelinesSIR";
	}

	/// <summary>
	/// Column header names for the second export layout. Many fields match the other class, but the
	/// spelling differs, for example IsolateID here versus IsolateId there, so the two classes
	/// cannot be swapped.
	/// </summary>
	public class CAESAR_Headers_v3
	{
		public static string RecordID { get; private set; } = "RecordID";

		public static string RecordType { get; private set; } = "RecordType";

		public static string RecordTypeVersion { get; private set; } = "RecordTypeVersion";

		public static string ReportingCountry { get; private set; } = "ReportingCountry";

		public static string Status { get; private set; } = "Status";

		public static string Subject { get; private set; } = "Subject";

		public static string DateUsedForStatistics { get; private set; } = "DateUsedForStatistics";

		public static string DataSource { get; private set; } = "DataSource";

		public static string Antibiotic { get; private set; } = "Antibiotic";

		public static string Age { get; private set; } = "Age";

		public static string DateOfHospitalisation { get; private set; } = "DateOfHospitalisation";

		public static string DiskLoad { get; private set; } = "DiskLoad";

		public static string ESBL { get; private set; } = "ESBL";

		public static string Gender { get; private set; } = "Gender";

		public static string HospitalID { get; private set; } = "HospitalID";

		public static string HospitalUnitType { get; private set; } = "HospitalUnitType";

		public static string IsolateID { get; private set; } = "IsolateID";

		public static string LaboratoryCode { get; private set; } = "LaboratoryCode";

		public static string Pathogen { get; private set; } = "Pathogen";

		public static string PatientCounter { get; private set; } = "PatientCounter";

		public static string PatientType { get; private set; } = "PatientType";

		public static string ResultCarbapenemases { get; private set; } = "ResultCarbapenemases";

		public static string ResultGradSign { get; private set; } = "ResultGradSign";

		public static string ResultGradSIR { get; private set; } = "ResultGradSIR";

		public static string ResultGradValue { get; private set; } = "ResultGradValue";

		public static string ResultMICSign { get; private set; } = "ResultMICSign";

		public static string ResultMICSIR { get; private set; } = "ResultMICSIR";

		public static string ResultMICValue { get; private set; } = "ResultMICValue";

		public static string ResultPbp2aAggl { get; private set; } = "ResultPbp2aAggl";

		public static string ResultPCRMec { get; private set; } = "ResultPCRMec";

		public static string ResultZoneSIR { get; private set; } = "ResultZoneSIR";

		public static string ResultZoneValue { get; private set; } = "ResultZoneValue";

		public static string Serotype { get; private set; } = "Serotype";

		public static string SIR { get; private set; } = "SIR";

		public static string Specimen { get; private set; } = "Specimen";

		public static string ReferenceGuidelinesSIR { get; private set; } = "ReferenceGuidelinesSIR";
	}

	public class ExportLibrary
	{
		/// <summary>
		/// Interpretation codes, each with and without the question-mark suffix, plus the wild-type
		/// and non-wild-type codes. Lookups ignore case under the invariant culture, and repeated
		/// codes collapse into one entry.
		/// </summary>
		internal static HashSet<string> IgnoredMeasurements { get; private set; } = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase)
		{
			AMRIE.Library.Constants.InterpretationCodes.Susceptible,
			AMRIE.Library.Constants.InterpretationCodes.Susceptible + AMRIE.Library.Constants.InterpretationCodes.QuestionMark,
			AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent,
			AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent + AMRIE.Library.Constants.InterpretationCodes.QuestionMark,
			AMRIE.Library.Constants.InterpretationCodes.NonSusceptible,
			AMRIE.Library.Constants.InterpretationCodes.NonSusceptible + AMRIE.Library.Constants.InterpretationCodes.QuestionMark,
			AMRIE.Library.Constants.InterpretationCodes.Intermediate,
			AMRIE.Library.Constants.InterpretationCodes.Intermediate + AMRIE.Library.Constants.InterpretationCodes.QuestionMark,
			AMRIE.Library.Constants.InterpretationCodes.Resistant,
			AMRIE.Library.Constants.InterpretationCodes.Resistant + AMRIE.Library.Constants.InterpretationCodes.QuestionMark,
			AMRIE.Library.Constants.InterpretationCodes.WildType,
			AMRIE.Library.Constants.InterpretationCodes.NonWildType
		};
	}

	public class QuickAnalysisFiltering
	{
		/// <summary>
		/// Sets up an isolate listing that writes its result to one new CALNEVIO SQLite file, then
		/// starts it. The datafiles array is used 1-based, so slot 0 is never read or copied.
		/// </summary>
		public static void FilterDataFiles(FileNameInfo[] datafiles, string outputFilePath, string outputFileName)
		{
			// connectionClosures is sized to the same upper bound as datafiles, so index counter
			// is valid for every file checked.
			string[] connectionClosures = new string[Information.UBound(datafiles, 1) + 1];
			int num = Information.UBound(datafiles, 1);
			// If datafiles holds only slot 0, this loop and the copy below do not run, and
			// BeginAnalysis is still called with no files.
			for (int counter = 1; counter <= num; counter++)
			{
				FileNameInfo inputFile = datafiles[counter];
				modDatabaseTools.CheckValidDataFile(inputFile.FilePath, inputFile.FileName, ref connectionClosures[counter]);
			}
			// The global analysis settings must all be set before BeginAnalysis is called, because
			// it reads them rather than taking them as arguments.
			Globals.Analysis.MacroName = TorroTec.TorroTec_Resources.Resources.DataFilter;
			Globals.Analysis.Study = AnalysisStudyTypes.IsolateListing;
			Globals.Analysis.LineListingAndSummary = false;
			Globals.Analysis.OutputMode = OutputModes.File;
			Globals.Analysis.ListingSummaryColumnVariable = 1;
			Globals.Analysis.ProfileSummaryColumnVariable = 1;
			// When the organism list is empty or its first code is blank, it is replaced by a
			// two-slot array whose slot 1 is "ALL". Any existing organism entries are dropped.
			if (Information.UBound(s_analysisOrganisms, 1) == 0 || string.IsNullOrEmpty(s_analysisOrganisms[1].Code))
			{
				s_analysisOrganisms = new Organism[2];
				s_analysisOrganisms[1].Code = "ALL";
			}
			// The input files are copied element by element into the global file list, which has
			// the same upper bound as datafiles.
			s_analysisFiles = new FileNameInfo[Information.UBound(datafiles, 1) + 1];
			int num2 = Information.UBound(s_analysisFiles, 1);
			for (int counter2 = 1; counter2 <= num2; counter2++)
			{
				s_analysisFiles[counter2] = datafiles[counter2];
			}
			// Output goes to one SQLite file at the given path and name, using the CALNEVIO
			// structure.
			s_analysisExportFiles.OutputFileFormat = DataFileFormats.CALNEVIO_SQLite;
			s_analysisExportFiles.OutputToCALNEVIOStructure = true;
			s_analysisExportFiles.NumExportFiles = 1;
			s_analysisExportFiles.FirstExportFilePath = outputFilePath;
			s_analysisExportFiles.FirstExportFileName = outputFileName;
			// These locals only supply default values for BeginAnalysis's ref and value
			// parameters; their values after the call are not used.
			int dataFileIsolateCount = 0;
			bool numericOrganismCodes = false;
			bool numericAntibioticCodes = false;
			bool printCompletionAlert = false;
			bool filteringHospitalNames = false;
			bool filteringProvinces = false;
			DateTime dateAndTimeHospitalListLastUpdated = default(DateTime);
			string hospitalSubsetListFileName = "";
			bool initializingAnalysis = false;
			DateTime dataFileLimitFirstDate = default(DateTime);
			DateTime dataFileLimitSecondDate = default(DateTime);
			bool reopenConnection = false;
			modAnalysisRoutines.BeginAnalysis(ref dataFileIsolateCount, ref numericOrganismCodes, ref numericAntibioticCodes, ref printCompletionAlert, ref filteringHospitalNames, ref filteringProvinces, ref initializingAnalysis, dateAndTimeHospitalListLastUpdated, hospitalSubsetListFileName, false, dataFileLimitFirstDate, dataFileLimitSecondDate, reopenConnection);
		}
	}
}
