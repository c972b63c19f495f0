/*
 * Exports isolate data to a PrilaLia output file, with an optional data check report.
 * ExportToPrilaLia first calls RunAnalysis, which temporarily changes the global laboratory
 * breakpoint settings and runs two generated macros. Those macros write into a temporary SQLite
 * file, and the settings are restored afterwards. The export then reads the two isolate listing
 * tables in step by ROW_IDX and builds one Model_A_Record per row pair. Exportable records go into
 * a Model A temp table inside one transaction; Model A writes lines directly, while Model B builds
 * its file from that table. The result is a return code.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Data.SQLite;
using System.Collections.Generic;

using TorroTec;
using TorroTec.TorroTec_Resources;
using CALNEVIO.TelviRen.Model_A;

using CALNEVIO.TelviRen.Model_B;

namespace CALNEVIO.TelviRen.Library
{
	public class PrilaLia_Exports
	{
		public static Constants.ReturnCodes ExportToPrilaLia(FileNameInfo[] inputFiles, 
			string outputFilePath, string outputFileName, bool modelA, int dataYear, bool applyDataYearFilter, 
			string dataRepresentativeness, bool applyDataRepresentativenessFilter, string surveillanceProgram, 
			bool applySurveillanceProgramFilter, bool useClinicalBreakpoints, bool generateReport, 
			string reportFilePath, string reportFileName)
		{
			//Use a SQLite database table to store all Model A submissions
			string tempDataFile = String.Format("{0}.sqlite", Guid.NewGuid());
			// Only the file name is generated here; the full path is formed later by appending it
			// to TemporaryFilesPath, both for the analysis output and for the connection string.
			FileHelper.AddTempFile(tempDataFile, Globals.s_tempFiles, Globals.TemporaryFilesPath);

			// RunAnalysis writes its SQLite output to the location described here, and the later
			// connection opens the same path.
			AnalysisExportFiles excelExportFileInfo = new AnalysisExportFiles();
			excelExportFileInfo.OutputFileFormat = DataFileFormats.SQLite;
			excelExportFileInfo.FirstExportFilePath = Globals.TemporaryFilesPath;
			excelExportFileInfo.FirstExportFileName = tempDataFile;
			excelExportFileInfo.SecondExportFileName = String.Empty;
			excelExportFileInfo.SecondExportFilePath = String.Empty;

			if (RunAnalysis(inputFiles, excelExportFileInfo, dataYear, applyDataYearFilter, dataRepresentativeness,
				applyDataRepresentativenessFilter, surveillanceProgram, applySurveillanceProgramFilter, useClinicalBreakpoints))
			{
				//Code in "exportsAnalysisData.vb" has logic pertaining to its use within the UI
				//Therefore, do not use it. Instead, adapt modImportExport logic into this routine
                //with streamlined parameters and results indicators
                //==========================================================================================================
				float dblMIC_Neg = Convert.ToSingle(0.002); // Convert to Single as MIC values are stored in Excel as Single
				float dblMIC_Pos = Convert.ToSingle(2048);
				// The bounds are passed by reference, so the routine may replace these defaults.
				modAnalysisRoutines.DefineAcceptableMicValues(ref dblMIC_Neg, ref dblMIC_Pos);

				bool isDataExportSuccessful = false;

				using (SQLiteConnection cn = new SQLiteConnection(
					SQLite_Database.GetSQLiteConnectionString(excelExportFileInfo.FirstExportFilePath + excelExportFileInfo.FirstExportFileName)))
				{
					//Open a database connection
					cn.Open();

					using (SQLiteCommand cmdFirst = new SQLiteCommand(String.Format("SELECT * FROM [1 - {0}] ORDER BY [ROW_IDX]", Resources.IsolateListing), cn))
					{
						using (SQLiteDataReader drFirst = cmdFirst.ExecuteReader())
						{
							// Maps each column name of the first table to its ordinal so records
							// can look up fields by name; a duplicate column name would make Add
							// throw.
							Dictionary<string, int> fieldNameLookup = new Dictionary<string, int>();
							for (int i = 0; i <= drFirst.FieldCount - 1; i++)
							{
								string s = drFirst.GetName(i);
								fieldNameLookup.Add(s, i);
							}

							using (var cmdSecond = new SQLiteCommand(String.Format("SELECT * FROM [2 - {0}] ORDER BY [ROW_IDX]", Resources.IsolateListing), cn))
							{
								using (SQLiteDataReader drSecond = cmdSecond.ExecuteReader())
								{
									StreamWriter writer = null;
									try
									{
										if (modelA)
										{
											// The writer exists only for Model A, which is why the
											// finally block checks for null.
											writer = new StreamWriter(outputFilePath + outputFileName);
											//Always include the header line for the data file
											writer.WriteLine(Model_A_Record.GetHeaderLine());
										}

										// The temp table is filled for both models, because the
										// Model B export builds its output from it after this
										// block.
										using (SQLiteCommand cmdInsert = Model_A_Record.SetupModelATempTable(cn, true))
										{
											// All inserts share one transaction committed after
											// the loop; if an exception escapes first, the
											// transaction is disposed without Commit, so its
											// inserts are not committed.
											using (SQLiteTransaction trans = cn.BeginTransaction())
											{
												//Process isolate data record
												while (drFirst.Read() && drSecond.Read())
												{
													// Rows are paired by position, so both queries must
													// order by ROW_IDX; the loop ends when either table
													// runs out, and extra rows in the longer table are
													// ignored.
													Model_A_Record modelAData = new Model_A_Record(drFirst, drSecond, fieldNameLookup, useClinicalBreakpoints);

													if (modelAData.IsExportable())
													{
														modelAData.SaveToModelATempTable(cmdInsert);
														if (modelA)
														{
															writer.WriteLine(modelAData.ToString());
														}
														// Set on the first exportable record; if none
														// qualify, the result is UnableToGenerateOutputFile
														// even though a Model A file holding only the header
														// exists.
														if (!isDataExportSuccessful)
														{
															isDataExportSuccessful = true;
														}
													}
												}

												trans.Commit();
											}
										}
									}
									finally
									{
										if (writer != null)
										{
											writer.Dispose();
										}
									}
								}

								if (!modelA)
								{
									// Runs after both readers are disposed but while the
									// connection is still open, so it can use the committed temp
									// table.
									Model_B_Export.CreateTempTableAndExportFile(cn, outputFilePath, outputFileName);
								}
							}
						}
					}
				}

				// Both conditions must hold: at least one exportable record and an output file on
				// disk.
				if (isDataExportSuccessful && File.Exists(outputFilePath + outputFileName))
				{
					if (generateReport)
					{
						if (modelA)
						{
							// The report is given the temp database name, and only the Model A
							// report also receives the data year.
							Model_A.DataCheckAndMonitoringReport.GenerateReport(tempDataFile, reportFilePath, reportFileName, surveillanceProgram,
								dataYear);
						}
						else
						{
							Model_B.DataCheckAndMonitoringReport.GenerateReport(tempDataFile, reportFilePath, reportFileName, surveillanceProgram);
						}
					}

					return Constants.ReturnCodes.Success;
				}
				else
				{
					return Constants.ReturnCodes.UnableToGenerateOutputFile;
				}
			}
			else
			{
				// RunAnalysis returns false when analysis was cancelled or no SQLite output file
				// was produced.
				return Constants.ReturnCodes.NoIsolatesFound;
			}
		}
		private static bool RunAnalysis(FileNameInfo[] inputFiles, AnalysisExportFiles outputFileInfo,
			int dataYear, bool applyDataYearFilter, string dataRepresentativeness, bool applyDataRepresentativenessFilter,
			string surveillanceProgram, bool applySurveillanceProgramFilter, bool useClinicalBreakpoints)
		{
			// The shared laboratory settings are saved here and restored in the finally block, so
			// they are reset even if a macro run throws.
			bool preActionValue = Globals.Laboratory.UseDynamicBreakpoints;
			AMR_Engine.InterpretationConfiguration preActionConfig = Globals.Laboratory.AMR_EngineConfig;
			try
			{
				Globals.Laboratory.UseDynamicBreakpoints = true;
				// A fresh default configuration replaces the shared one, so only the breakpoint
				// type set below differs from the defaults.
				Globals.Laboratory.AMR_EngineConfig = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();
				if (useClinicalBreakpoints)
				{
					// Clinical mode prioritises human breakpoints; otherwise ECOFF values are
					// used.
					Globals.Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = new List<string>(1) { "Human" };
				}
				else
				{
					Globals.Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = new List<string>(1) { "ECOFF" };
				}

				// Cancellation is checked once, before either macro runs; a cancelled run returns
				// false without touching the output.
				if (!Globals.CancelAnalysis)
				{
					//Automatically generate the macro code 
					Tuple<string, string> macroCodeInfo = MacroPreparation.GeneratePrilaLia_Macros(dataYear, applyDataYearFilter, dataRepresentativeness,
						applyDataRepresentativenessFilter, surveillanceProgram, applySurveillanceProgramFilter);

					//Initialize analysis-related variables
					modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts,
						ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

					// The cluster count is reset to zero before this analysis.
					Globals.s_saTScanClusterCount = 0;

					//Analyze data
					Criteria[] macroCriteria = new Criteria[1];

					string macroName = "QUICK_ANALYSIS";
					string macroAnalysisPath = Globals.TemporaryFilesPath;
                    string macroCode = macroCodeInfo.Item1;
					bool interpretIsolates = false;
					//All possible measurements are now included in the analysis
					string dataFilter = Resources.TestMeasurements;
					bool macroHasDeterminationFilter = false;
					bool macroCultivateIsolates = true;
					OutputModes outputMode = OutputModes.File;
					string errorMessage = string.Empty;

					// The first generated macro (Item1) analyses measurements and writes to the
					// SQLite output described by outputFileInfo.
					modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref macroName, ref macroAnalysisPath, ref macroCode, 
						ref interpretIsolates, ref errorMessage, ref macroHasDeterminationFilter, ref macroCultivateIsolates, 
						ref inputFiles, ref macroCriteria, ref outputMode, ref outputFileInfo);

					//Interpret isolates
					macroName = "QUICK_ANALYSIS";
					// Every argument is reassigned because the previous ReadRunMacro call received
					// them by reference and may have changed them.
					macroAnalysisPath = Globals.TemporaryFilesPath;
                    macroCode = macroCodeInfo.Item2;
					interpretIsolates = false;
					//All possible measurements are now included in the analysis
					dataFilter = Resources.TestInterpretations;
					macroHasDeterminationFilter = false;
					macroCultivateIsolates = true;
					outputMode = OutputModes.File;
					errorMessage = string.Empty;

                    // The second macro (Item2) interprets isolates and writes to the same output
                    // location as the first.
                    modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref macroName, ref macroAnalysisPath, ref macroCode, 
						ref interpretIsolates, ref errorMessage, ref macroHasDeterminationFilter, ref macroCultivateIsolates,
						ref inputFiles, ref macroCriteria, ref outputMode, ref outputFileInfo);

					// Success is judged only by whether the SQLite output file now exists.
					return File.Exists(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName);
				}

				return false;
			}
			finally
			{
				Globals.Laboratory.UseDynamicBreakpoints = preActionValue;
				Globals.Laboratory.AMR_EngineConfig = preActionConfig;
			}
		}
	}
}
