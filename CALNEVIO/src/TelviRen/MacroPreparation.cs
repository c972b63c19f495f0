/*
 * Builds two filtered macro files from stored templates and returns their generated file names.
 * GeneratePrilaLia_Macros reads the measurements template and then the interpretations template
 * line by line. It copies each one to a new file in the temporary-files folder. Along the way it
 * swaps any line that exactly matches an enabled filter key for a generated "Isolates: field =
 * value" line. The three helpers only format those replacement lines, and the boolean flags decide
 * which of them are used.
 */
using System;
using System.IO;
using TorroTec;

namespace CALNEVIO.TelviRen
{
	internal class MacroPreparation
	{
		public static Tuple<string, string> GeneratePrilaLia_Macros(int dataYear, bool applyDataYearFilter, string dataRepresentativeness, bool applyDataRepresentativenessFilter, string surveillanceProgram, bool applySurveillanceProgramFilter)
		{
			// Bare GUID strings serve as file names. They are joined to Globals.TemporaryFilesPath
			// by plain string concatenation when written, so the returned tuple holds these names,
			// not full paths.
			var measurementExportPath = System.Guid.NewGuid().ToString();
			var interpretationExportPath = System.Guid.NewGuid().ToString();
			FileHelper.AddTempFile(measurementExportPath, Globals.s_tempFiles, Globals.TemporaryFilesPath);
			FileHelper.AddTempFile(interpretationExportPath, Globals.s_tempFiles, Globals.TemporaryFilesPath);
			var dataYearMacroLine = GenerateMacroLineForDataYear(dataYear);
			var dataRepresentativenessMacroLine = GenerateMacroLineForDataRepresentativeness(dataRepresentativeness);
			var surveillanceProgramMacroLine = GenerateMacroLineForSurveillanceProgram(surveillanceProgram);
			foreach (var item in new[] { new Tuple<string, string>(Constants.PrilaLia_MacroName_Measurements, measurementExportPath), new Tuple<string, string>(Constants.PrilaLia_MacroName_Interpretations, interpretationExportPath) })
			{
				using (var sr = new StreamReader(Globals.ApplicationPrilaLia_MacroTemplatePath + item.Item1))
				using (var sw = new StreamWriter(Globals.TemporaryFilesPath + item.Item2))
				{
					while (!sr.EndOfStream)
					{
						var line = sr.ReadLine();
						// A key line is replaced only when its whole text equals the key and its
						// flag is set. With the flag off, the key line is copied through
						// unchanged. Because of the else-if chain, at most one replacement happens
						// per line.
						if (applyDataYearFilter && (line ?? "") == (Constants.PrilaLia_DataYear_MacroKey ?? ""))
						{
							sw.WriteLine(dataYearMacroLine);
						}
						else if (applyDataRepresentativenessFilter && (line ?? "") == (Constants.PrilaLia_DataRepresentativeness_MacroKey ?? ""))
						{
							sw.WriteLine(dataRepresentativenessMacroLine);
						}
						else if (applySurveillanceProgramFilter && (line ?? "") == (Constants.PrilaLia_SurveillanceProgram_MacroKey ?? ""))
						{
							sw.WriteLine(surveillanceProgramMacroLine);
						}
						else
						{
							sw.WriteLine(line);
						}
					}
				}
			}
			return new Tuple<string, string>(measurementExportPath, interpretationExportPath);
		}

		private static string GenerateMacroLineForDataYear(int dataYear)
		{
			// For example, dataYear 2021 yields "Isolates: ", then the VetFields.DataYear text,
			// then " = ", then the ToInvariant text of 2021.
			return string.Format("Isolates: {0} = {1}", VetFields.DataYear, dataYear.ToInvariant());
		}

		private static string GenerateMacroLineForDataRepresentativeness(string dataRepresentativeness)
		{
			return string.Format("Isolates: {0} = {1}", VetFields.DataRepresentativeness, dataRepresentativeness);
		}

		private static string GenerateMacroLineForSurveillanceProgram(string surveillanceProgram)
		{
			return string.Format("Isolates: {0} = {1}", VetFields.SurveillanceProgram, surveillanceProgram);
		}
	}
}
