/*
 * Builds a command line for an external executable and runs it. Date placeholders inside
 * angle-bracketed segments of an argument template are expanded against a run date, and a segment
 * with '*' can be resolved to one existing file. The constructor expands the template once and
 * stores the result, so every call to Run reuses the same arguments and the same date.
 * ParseArguments is static and can be used on its own. LocateMatchingFile is reached only from
 * ParseArguments.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading.Tasks;

namespace TorroTec.AutomationLibrary
{
	public class ProcessConfiguration
	{
		/// <summary>
		/// The lazy match takes each segment from a '&lt;' to the nearest '&gt;', so
		/// "&lt;a&gt;x&lt;b&gt;" gives two segments. An empty "&lt;&gt;" is not matched because at
		/// least one character is required.
		/// </summary>
		private static readonly Regex s_fileNameRegex = new Regex(@"<.+?>", RegexOptions.Compiled);

		private static readonly Regex s_longYearRegex = new Regex(@"\{yyyy\}", RegexOptions.Compiled);
		private static readonly Regex s_shortYearRegex = new Regex(@"\{yy\}", RegexOptions.Compiled);

		private static readonly Regex s_exactDayRegex = new Regex(@"\{dd\}", RegexOptions.Compiled);
		private static readonly Regex s_exactShortDayRegex = new Regex(@"\{d\}", RegexOptions.Compiled);
		/// <summary>
		/// Matches an offset such as {dd-1} or {dd+3}. Only the first such token in a segment is
		/// read.
		/// </summary>
		private static readonly Regex s_plusMinusDayRegex = new Regex(@"\{dd(\-|\+)\d+\}", RegexOptions.Compiled);
		private static readonly Regex s_plusMinusShortDayRegex = new Regex(@"\{d(\-|\+)\d+\}", RegexOptions.Compiled);

		private static readonly Regex s_monthRegex = new Regex(@"\{MM\}", RegexOptions.Compiled);
		private static readonly Regex s_textMonthRegex = new Regex(@"\{MMM\}", RegexOptions.Compiled);

		/// <summary>
		/// Any '*' in a segment marks it for a file lookup.
		/// </summary>
		private static readonly Regex s_kleeneStarRegex = new Regex(@"\*", RegexOptions.Compiled);

		public ProcessConfiguration(string binaryPath_, string argumentTemplate_, DateTime runAsOfDate_)
		{
			BinaryPath = binaryPath_;
			// The template is expanded here with file lookup on, so a wildcard segment with no
			// matching file makes the constructor throw.
			ParsedArgumentString = ParseArguments(argumentTemplate_, runAsOfDate_, true);
		}

		private string BinaryPath { get; set; }

		public string ParsedArgumentString { get; private set; }

		/// <summary>
		/// Returns true only for exit code 0. Output, errors and the exit code go to the event log
		/// when one is given, otherwise to the console. Throws InvalidOperationException if the
		/// process does not start.
		/// </summary>
		public bool Run(EventLog log = null, bool serviceManagedRun = false, bool scheduledRun = false)
		{
			using (Process process = new Process())
			{
				// Redirected streams and EnvironmentVariables both require UseShellExecute to be
				// false.
				process.StartInfo = new ProcessStartInfo(BinaryPath, ParsedArgumentString)
				{
					UseShellExecute = false,
					RedirectStandardOutput = true,
					RedirectStandardError = true
				};

				if (serviceManagedRun)
				{
					//Specify metadata about the caller to the spawned process. This will be inherited by the process when it starts.
					process.StartInfo.EnvironmentVariables["CALNEVIO_AUTOMATION_SERVICE_RUN"] = "1";
					// scheduledRun has no effect unless serviceManagedRun is set.
					process.StartInfo.EnvironmentVariables["CALNEVIO_AUTOMATION_SCHEDULED_RUN"] = scheduledRun ? "1" : "0";
				}

				if (!process.Start())
				{
					throw new InvalidOperationException($"Unable to start process '{BinaryPath}'.");
				}

				// Both streams are read asynchronously before waiting on exit. If the parent only
				// waited, a child that fills a pipe buffer would block, and both would hang.
				Task<string> standardOutputTask = process.StandardOutput.ReadToEndAsync();
				Task<string> standardErrorTask = process.StandardError.ReadToEndAsync();

				process.WaitForExit();

				// Waits until both streams have been read to the end.
				Task.WaitAll(standardOutputTask, standardErrorTask);

				string standardOutput = standardOutputTask.Result;
				if (!string.IsNullOrEmpty(standardOutput))
				{
					if (log != null)
					{
						log.WriteEntry(standardOutput);
					}
					else
					{
						Console.WriteLine(standardOutput);
					}
				}

				string errorOutput = standardErrorTask.Result;
				if (!string.IsNullOrEmpty(errorOutput))
				{
					if (log != null)
					{
						log.WriteEntry(errorOutput);
					}
					else
					{
						Console.WriteLine(errorOutput);
					}
				}

				// The exit code is logged on every run, including successful ones.
				string exitCodeMessage = $"[{BinaryPath}] Exit code: {process.ExitCode}";
				if (log != null)
				{
					log.WriteEntry(exitCodeMessage);
				}
				else
				{
					Console.WriteLine(exitCodeMessage);
				}

				return process.ExitCode == 0;
			}
		}

		/// <summary>
		/// Returns an empty string for a null or whitespace template. In each segment, the day
		/// token is expanded first, and an offset moves the reference date that the year and month
		/// also use. For example, a run date on the 1st with &lt;f{dd-1}{MM}&gt; gives the last day
		/// and the number of the previous month.
		/// </summary>
		public static string ParseArguments(string argTemplate, DateTime runDate, bool locateIndividualFile = true)
		{
			if (!string.IsNullOrWhiteSpace(argTemplate))
			{
				var parsedArgString = argTemplate;

				var filenameMatches = s_fileNameRegex.Matches(argTemplate);

				foreach (Match filenameMatch in filenameMatches)
				{
					var referenceDate = runDate;

					var parsedFilename = filenameMatch.Value;

					// Only one day form is applied per segment, in this order: {dd±n}, {d±n},
					// {dd}, {d}. Replace changes every copy of the chosen token.
					if (s_plusMinusDayRegex.IsMatch(filenameMatch.Value))
					{
						var dayQueryMatch = s_plusMinusDayRegex.Match(filenameMatch.Value);
						var dayQueryOffset = dayQueryMatch.Value;

						// Stripping "{dd" and "}" leaves a signed number such as "-1", which
						// int.Parse accepts. A number too large for int throws OverflowException.
						var offsetParsed = int.Parse(dayQueryOffset.Replace("{dd", string.Empty).Replace("}", string.Empty));
						referenceDate = referenceDate.AddDays(offsetParsed);

						parsedFilename = parsedFilename.Replace(dayQueryOffset, referenceDate.ToString("dd"));
					}
					else if (s_plusMinusShortDayRegex.IsMatch(filenameMatch.Value))
					{
						var dayQueryMatch = s_plusMinusShortDayRegex.Match(filenameMatch.Value);
						var dayQueryOffset = dayQueryMatch.Value;

						var offsetParsed = int.Parse(dayQueryOffset.Replace("{d", string.Empty).Replace("}", string.Empty));
						referenceDate = referenceDate.AddDays(offsetParsed);

						// "%d" is needed because "d" alone is the standard short-date pattern.
						// With %, it gives the day of the month with no leading zero.
						parsedFilename = parsedFilename.Replace(dayQueryOffset, referenceDate.ToString("%d"));
					}
					else if (s_exactDayRegex.IsMatch(filenameMatch.Value))
					{
						var dayQueryMatch = s_exactDayRegex.Match(filenameMatch.Value);
						var dayQueryOffset = dayQueryMatch.Value;

						parsedFilename = parsedFilename.Replace(dayQueryOffset, referenceDate.ToString("dd"));
					}
					else if (s_exactShortDayRegex.IsMatch(filenameMatch.Value))
					{
						var dayQueryMatch = s_exactShortDayRegex.Match(filenameMatch.Value);
						var dayQueryOffset = dayQueryMatch.Value;

						parsedFilename = parsedFilename.Replace(dayQueryOffset, referenceDate.ToString("%d"));
					}

					// Only one year form is applied per segment.
					if (s_longYearRegex.IsMatch(filenameMatch.Value))
					{
						var paramMatch = s_longYearRegex.Match(filenameMatch.Value);
						var param = paramMatch.Value;

						parsedFilename = parsedFilename.Replace(param, referenceDate.ToString("yyyy"));
					}
					else if (s_shortYearRegex.IsMatch(filenameMatch.Value))
					{
						var paramMatch = s_shortYearRegex.Match(filenameMatch.Value);
						var param = paramMatch.Value;

						parsedFilename = parsedFilename.Replace(param, referenceDate.ToString("yy"));
					}

					// Only one month form is applied per segment. MMM gives the abbreviated month
					// name of the current culture.
					if (s_monthRegex.IsMatch(filenameMatch.Value))
					{
						var paramMatch = s_monthRegex.Match(filenameMatch.Value);
						var param = paramMatch.Value;

						parsedFilename = parsedFilename.Replace(param, referenceDate.ToString("MM"));
					}
					else if (s_textMonthRegex.IsMatch(filenameMatch.Value))
					{
						var paramMatch = s_textMonthRegex.Match(filenameMatch.Value);
						var param = paramMatch.Value;

						parsedFilename = parsedFilename.Replace(param, referenceDate.ToString("MMM"));
					}

					// All angle brackets are removed from the segment, not just the outer pair.
					parsedFilename = parsedFilename.Replace("<", string.Empty).Replace(">", string.Empty);

					// The star test uses the segment before expansion. With file lookup off, the
					// '*' stays in the output.
					if (locateIndividualFile && s_kleeneStarRegex.IsMatch(filenameMatch.Value))
					{
						//This call may throw an exception, so take care after calling it.
						parsedFilename = LocateMatchingFile(parsedFilename);
					}

					// Replaces every occurrence of this segment text in the whole string, so
					// repeated identical segments are all expanded on the first pass.
					parsedArgString = parsedArgString.Replace(filenameMatch.Value, parsedFilename);
				}

				return parsedArgString;
			}
			else
			{
				return string.Empty;
			}
		}

		//Add support for the Kleene star to search for and obtain file names matching a pattern. If several files match, return the last one in alphabetical order. ASSUMPTION: w* matches w*.whonetdb, i.e. the search is anchored at the start of the file name, not the end.
		private static string LocateMatchingFile(string fullPathSearchPattern)
		{
			//Strip out the quotes, if present.
			var quoted = fullPathSearchPattern.StartsWith("\"") && fullPathSearchPattern.EndsWith("\"");
			// Quotes are removed everywhere in the pattern. They are added back only if the
			// pattern both started and ended with a quote.
			fullPathSearchPattern = fullPathSearchPattern.Replace("\"", string.Empty);

			//Bifurcate the pattern into path and fileSearchPattern.
			var lastSlashIndex = fullPathSearchPattern.LastIndexOf(@"\");
			//Include the separating \ in the file path.
			var parsedFilePath = fullPathSearchPattern.Substring(0, lastSlashIndex + 1);
			// Only a backslash is treated as the separator.
			var parsedFileSearchPattern = fullPathSearchPattern.Substring(lastSlashIndex + 1, fullPathSearchPattern.Length - lastSlashIndex - 1);

			//Enumerate all files, sort them in alphabetical order, and materialize into a List.
			var allFiles = Directory.EnumerateFiles(parsedFilePath, parsedFileSearchPattern).OrderBy(fileName => fileName).ToList();

			// When nothing matches, the exception reaches ParseArguments and any constructor
			// calling it. Ordering uses the default string comparer.
			if (allFiles.Count >= 1)
			{
				//Return the last file found.
				var lastFileName = allFiles.OrderBy(f => f).Last();
				if (quoted)
				{
					// EnumerateFiles returns the given directory joined with the file name, so the
					// quoted result is a full path.
					return $@"""{lastFileName}""";
				}
				else
				{
					return lastFileName;
				}
			}
			else
			{
				throw new Exception("No matching file found.");
			}
		}
	}
}
