/*
 * Splits a report's macros into separate worker processes of the same executable and runs them
 * under a dependency plan. In the parent, TryRun reads the report's directives. Prepare rewrites
 * each macro into its own task directory, with every output redirected into an artifacts folder.
 * Run then starts workers up to a limit, waits on prerequisites, checks each worker's result.json
 * against its mappings and hashes, and copies products to their real destinations. In a worker,
 * the environment variable makes InitializeWorker load the context, ApplyWorkerPaths and
 * ApplyLaboratoryOptions apply it, AnalysisCompleted counts each analysis, and CompleteWorker
 * writes the result record. The two sides share only the task directory and the JSON files in it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Json;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
	/// <summary>
	/// Static state here is per process. In the parent, Current stays null and only the scheduling
	/// members run. In a worker, the counters and requiredArtifacts collect what CompleteWorker
	/// reports.
	/// </summary>
	internal static class MacroProcessReport
	{
		/// <summary>
		/// A process is a worker only when this variable is set. Its value is the full path of the
		/// task's context.json, which RunningWorker sets before launch.
		/// </summary>
		internal const string WorkerVariable = "CALNEVIO_MACRO_WORKER";
		/// <summary>
		/// Read by RequestedEpiWorkers to size the automatic epidemiology region.
		/// </summary>
		internal const string EpiWorkersVariable = "CALNEVIO_EPI_WORKERS";
		/// <summary>
		/// Holds the file names of analysis outputs that AnalysisCompleted found on disk. The
		/// case-insensitive set collapses repeats. CompleteWorker sends the set to the parent, and
		/// ValidateResult requires each non-scratch name to appear among the published artifacts.
		/// </summary>
		static readonly HashSet<string> requiredArtifacts = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
		/// <summary>
		/// Compared in CompleteWorker with the context's ExpectedAnalyses, which counts BEGIN
		/// ANALYSIS lines.
		/// </summary>
		static int completedAnalyses;
		/// <summary>
		/// Counts analyses that ended with zero isolates and therefore needed no output file.
		/// ValidateResult requires this to be between zero and the total.
		/// </summary>
		static int noDataAnalyses;
		/// <summary>
		/// Null in the parent and in ordinary runs. Every worker hook below returns at once in that
		/// case, so they can be called unconditionally.
		/// </summary>
		internal static WorkerContext Current { get; private set; }

		/// <summary>
		/// Only a process started with the worker variable is changed here. The context must be
		/// version 1 and have an id. The command line must hold exactly one argument naming the
		/// context's macro. Both context.json and the macro must sit in the task directory, so a
		/// context cannot point a worker at another run's files.
		/// </summary>
		internal static void InitializeWorker()
		{
			string path = Environment.GetEnvironmentVariable(WorkerVariable);
			if (string.IsNullOrWhiteSpace(path)) return;
			Globals.s_batchMode = true;
			Current = Read<WorkerContext>(path);
			string[] arguments = Environment.GetCommandLineArgs();
			if (Current.Version != 1 || string.IsNullOrEmpty(Current.Id) || arguments.Length != 2 || !SamePath(arguments[1], Current.Macro) || !SamePath(Path.GetDirectoryName(path), Current.Directory) || !SamePath(Path.GetDirectoryName(Current.Macro), Current.Directory)) throw new InvalidDataException("Invalid macro worker context.");
			// The parent writes the "start" file only after it has assigned the process to its job
			// object. Waiting here, with 20 ms polls up to 30 seconds, keeps the worker from doing
			// analysis work before it is owned.
			var wait = Stopwatch.StartNew();
			while (!File.Exists(Path.Combine(Current.Directory, "start"))) {
				if (wait.Elapsed > TimeSpan.FromSeconds(30)) throw new TimeoutException("The macro worker was not assigned to its owning job.");
				Thread.Sleep(20);
			}
			// Restores the parent's settings snapshot. SettingsPropertyValue turns the serialized
			// string or base64-decoded bytes back into the property's type. A name the worker's
			// settings do not define throws rather than being skipped.
			foreach (var setting in Current.Settings) {
				var descriptor = CALNEVIO.Properties.Settings.Default.Properties[setting.Name] ?? throw new InvalidDataException("Unknown worker setting.");
				var value = new SettingsPropertyValue(descriptor) { SerializedValue = setting.Binary ? (object)Convert.FromBase64String(setting.Value) : setting.Value };
				CALNEVIO.Properties.Settings.Default[setting.Name] = value.PropertyValue;
			}
			CALNEVIO.Properties.Settings.Default.UpgradeSettings = false;
			// Uses the parent's as-of date, so date tokens resolve the same way Prepare resolved
			// them when it reserved destinations.
			Globals.s_clusterRunAsOfDate = Current.AsOf;
		}

		/// <summary>
		/// Points temporary files at the task's own scratch folder, so concurrent workers never
		/// share temp file names. Output, data, configuration and macro paths take the parent's
		/// current values, which can differ from the defaults carried in the settings snapshot.
		/// </summary>
		internal static void ApplyWorkerPaths()
		{
			if (Current == null) return;
			string scratch = Path.Combine(Current.Directory, "scratch");
			Globals.SetTemporaryFilesPath(scratch + Path.DirectorySeparatorChar);
			Globals.s_applicationOutputPathCurrent = Current.OutputPath;
			Globals.s_applicationDataPathCurrent = Current.DataPath;
			Globals.s_applicationConfigPath = Current.ConfigurationPath;
			Globals.s_applicationMacroPathCurrent = Current.MacroPath;
		}

		internal static void ApplyLaboratoryOptions()
		{
			// IntrinsicResistance is non-null only when Prepare ran for a quick analysis with
			// dynamic breakpoints. The analysis options then receive a clone of the updated engine
			// configuration, not the laboratory's own instance.
			if (Current?.IntrinsicResistance is bool value && Globals.Laboratory.UseDynamicBreakpoints && Globals.Laboratory.AMR_EngineConfig != null) {
				Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = value;
				Globals.s_analysisOptions.AMR_EngineConfig = Globals.Laboratory.AMR_EngineConfig.Clone();
			}
		}

		/// <summary>
		/// Called once per finished analysis. A cancelled or failed analysis throws, so the worker
		/// ends with an error instead of producing a result. With zero isolates, the analysis
		/// counts as no-data and needs no file. Otherwise, a file-mode output must exist, and its
		/// name is recorded as required.
		/// </summary>
		internal static void AnalysisCompleted(int isolateCount)
		{
			if (Current == null) return;
			if (Globals.CancelAnalysis || Globals.s_errorEncounteredDuringAnalysis) throw new InvalidOperationException("Macro worker analysis did not complete successfully.");
			completedAnalyses++;
			if (isolateCount == 0) noDataAnalyses++;
			if (isolateCount > 0 && Globals.Analysis.OutputMode == OutputModes.File) {
				string product = Path.Combine(Globals.s_analysisExportFiles.FirstExportFilePath, Globals.s_analysisExportFiles.FirstExportFileName);
				if (!File.Exists(product)) throw new InvalidDataException("Macro worker did not produce its analysis output.");
				requiredArtifacts.Add(Path.GetFileName(product));
			}
		}

		/// <summary>
		/// Refuses to write a result unless the interpreter succeeded, the analysis count equals
		/// ExpectedAnalyses and is above zero, and no cancel, error or nonzero batch exit code is
		/// set. A missing result.json then makes the parent treat the task as failed.
		/// </summary>
		internal static void CompleteWorker(bool interpreterSucceeded)
		{
			if (Current == null) return;
			if (!interpreterSucceeded || completedAnalyses != Current.ExpectedAnalyses || completedAnalyses == 0 || Globals.CancelAnalysis || Globals.s_errorEncounteredDuringAnalysis || Globals.s_batchModeExitCode != 0) throw new InvalidDataException("The macro worker did not complete all requested analyses.");
			string completed = Path.Combine(Current.Directory, "completed");
			Directory.CreateDirectory(completed);
			// Session carries this worker's own session key; ValidateResult rejects it if it
			// equals the parent's. The profile matrix is flattened row by row, so in a 2 by 3
			// array, row 1, column 2 lands at index 5.
			var result = new WorkerResult { Id = Current.Id, Session = Globals.SessionKey, Analyses = completedAnalyses, NoDataAnalyses = noDataAnalyses, ClusterCount = Globals.s_saTScanClusterCount,
				RequiredArtifacts = requiredArtifacts.ToArray(), ProfilePrimary = Globals.s_numProfileDrugsPrimary, ProfileTotal = Globals.s_numProfileDrugsTotal,
				ProfileRows = Globals.s_profileDrugs.GetLength(0), ProfileColumns = Globals.s_profileDrugs.GetLength(1), ProfileDrugs = Globals.s_profileDrugs.Cast<int>().ToArray() };
			// Every file in artifacts must match exactly one mapping, or MatchMapping throws.
			// Scratch files stay behind. The others are copied into completed, and their length
			// and SHA-256 are taken from the source, which the parent later checks against the
			// copy.
			foreach (string source in Directory.GetFiles(Path.Combine(Current.Directory, "artifacts"))) {
				string name = Path.GetFileName(source);
				var mapping = MatchMapping(Current.Mappings, name);
				if (mapping.Scratch) continue;
				string destination = ExpandDestination(mapping, name);
				// File.Copy without overwrite makes a name that already exists in completed an
				// error rather than a silent replacement.
				File.Copy(source, Path.Combine(completed, name));
				result.Artifacts.Add(new Artifact { Name = name, Destination = destination, Length = new FileInfo(source).Length, Hash = Hash(source) });
			}
			// Write uses CreateNew, and the rename happens only after the record is fully written.
			// The parent therefore never reads a half-written result.json.
			Write(Path.Combine(Current.Directory, "result.partial"), result);
			File.Move(Path.Combine(Current.Directory, "result.partial"), Path.Combine(Current.Directory, "result.json"));
			ReportPerformance.RecordCounters("worker-result", completedAnalyses, noDataAnalyses, result.Artifacts.Count);
		}

		/// <summary>
		/// An unset or blank variable gives 4. Any other value must be exactly one of the listed
		/// counts. NumberStyles.None rejects signs and spaces, so "+4" or " 8" throw. A value of 0
		/// turns off automatic parallel mode, because TryRun requires epiWorkers above zero.
		/// </summary>
		internal static int RequestedEpiWorkers()
		{
			string value = Environment.GetEnvironmentVariable(EpiWorkersVariable);
			if (string.IsNullOrWhiteSpace(value)) return 4;
			if (!int.TryParse(value, NumberStyles.None, CultureInfo.InvariantCulture, out int result) || !new[] { 0, 1, 2, 4, 8, 16, 24 }.Contains(result)) throw new InvalidDataException("CALNEVIO_EPI_WORKERS must be 0, 1, 2, 4, 8, 16, or 24.");
			return result;
		}

		/// <summary>
		/// A false return tells the caller to run the report serially itself. True means the whole
		/// report ran here. A worker never runs a process report, so regions do not nest.
		/// </summary>
		internal static bool TryRun(string reportPath, string componentBase, string caller, FileNameInfo[] inputs, Criteria[] criteria, OutputModes outputChoice, bool runReport, bool continueOnErrors, int minimumIsolates, int minimumPercentage, bool nonResistant, int epiWorkers, Action<string> progress)
		{
			if (!runReport || Current != null) return false;
			string[] lines = File.ReadAllLines(reportPath);
			var modes = lines.Where(line => { string mode = null; return MacroReportPlan.TryDirective(line, "Execution mode", ref mode); }).ToArray();
			// A report may carry at most one execution mode line, and its value must be Serial or
			// Parallel processes, compared case-insensitively.
			if (modes.Length > 1 || modes.Any(line => { string mode = null; return MacroReportPlan.TryDirective(line, "Execution mode", ref mode) && !string.Equals(mode, "Parallel processes", StringComparison.OrdinalIgnoreCase) && !string.Equals(mode, "Serial", StringComparison.OrdinalIgnoreCase); })) throw new InvalidDataException("A report may declare one execution mode: Serial or Parallel processes.");
			bool declared = modes.Any(line => { string mode = null; return MacroReportPlan.TryDirective(line, "Execution mode", ref mode) && string.Equals(mode, "Parallel processes", StringComparison.OrdinalIgnoreCase); });
			// Parallel mode is automatic only for the shared Epidemiology.rpt template, when it
			// declares no mode and the worker count is above zero.
			bool automatic = epiWorkers > 0 && modes.Length == 0 && SamePath(reportPath, Path.Combine(Globals.ApplicationStandardReportsMacroTemplatePath, "Shared", "Epidemiology.rpt"));
			var maximums = lines.Where(line => { string maximum = null; return MacroReportPlan.TryDirective(line, "Maximum workers", ref maximum); }).ToArray();
			// Maximum workers may appear only once, and only together with a declared Parallel
			// processes mode.
			if (maximums.Length > 1 || maximums.Length != 0 && !declared) throw new InvalidDataException("Maximum workers may be declared once in a Parallel processes report.");
			// Serial mode, or no mode outside the automatic template, leaves the report to the
			// serial path.
			if (!declared && !automatic) return false;
			if (Globals.s_glassExportRunning) throw new InvalidDataException("GLASS report macros must remain serial because they share an output database.");
			// Only file output is allowed, and criteria beyond the first entry are rejected.
			if (outputChoice != OutputModes.NotSet || criteria.Skip(1).Any()) throw new InvalidDataException("Process reports do not support caller output overrides or additional criteria.");
			// Automatic mode uses the requested epidemiology count. A declared report starts at 1
			// until a Maximum workers line sets it.
			int maximumWorkers = automatic ? epiWorkers : 1;
			var scope = new List<string>();
			for (int index = 1; index < lines.Length; index++) {
				string line = lines[index];
				if (string.IsNullOrWhiteSpace(line) || line.TrimStart().StartsWith("//", StringComparison.Ordinal)) continue;
				string value = null;
				if (MacroReportPlan.TryDirective(line, "Execution mode", ref value)) {
					if (!string.Equals(value, "Parallel processes", StringComparison.OrdinalIgnoreCase)) throw new InvalidDataException("Unsupported report execution mode.");
				} else if (MacroReportPlan.TryDirective(line, "Maximum workers", ref value)) {
					// Only 1 to 4 are accepted, so a declared value of 3 runs at most three
					// workers at once. Anything else, or a non-number, throws.
					if (!int.TryParse(value, out maximumWorkers) || maximumWorkers < 1 || maximumWorkers > 4) throw new InvalidDataException("Maximum workers must be between 1 and 4.");
				} else {
					// Any other non-comment line is taken as a macro path relative to
					// componentBase. A nested report or command line fails the extension check
					// below.
					string path = Path.GetFullPath(Path.Combine(componentBase, MacroReportPlan.UnquotePath(line.Trim())));
					if (!string.Equals(Path.GetExtension(path), ".mcr", StringComparison.OrdinalIgnoreCase)) throw new InvalidDataException("A process report scope may contain only macros; nested reports and commands remain serial barriers.");
					scope.Add(path);
				}
			}
			// Entries and their Prerequisites come from MacroReportPlan. Run rebuilds the plan
			// once it knows which macros are cluster studies.
			var plan = new MacroReportPlan(scope, null);
			if (plan.Entries.Count == 0) throw new InvalidDataException("The process report contains no macros.");
			string[] reportFields = Array.Empty<string>();
			int reportStart = 0;
			Misc.ParseDelimitedLine(lines[0], "=", true, ref reportStart, ref reportFields, 2, true);
			// The header field at index 2 becomes the report name used in progress messages and in
			// each worker context.
			Globals.Analysis.ReportName = DynamicTranslator.Report(reportFields[2]);
			Run(plan, caller, inputs, maximumWorkers, continueOnErrors, minimumIsolates, minimumPercentage, nonResistant, automatic, progress);
			return true;
		}

		/// <summary>
		/// Builds a task directory with scratch and artifacts folders and writes run.mcr. The
		/// rewritten macro drops Depends upon lines, starts with a single resolved Laboratory line,
		/// and redirects every output into artifacts. Quick analysis takes the laboratory and data
		/// files from the caller; otherwise both come from the macro's own directives.
		/// </summary>
		static WorkerContext Prepare(string taskDirectory, string macro, string caller, FileNameInfo[] inputs, int minimumIsolates, int minimumPercentage, bool nonResistant, bool epiRegion, List<SettingValue> settings)
		{
			Directory.CreateDirectory(taskDirectory);
			Directory.CreateDirectory(Path.Combine(taskDirectory, "scratch"));
			Directory.CreateDirectory(Path.Combine(taskDirectory, "artifacts"));
			bool quickAnalysis = caller == "QUICK_ANALYSIS";
			// For a quick analysis, the caller's current laboratory file is fixed here, and
			// Laboratory lines in the macro are ignored.
			string configurationPath = quickAnalysis ? Path.GetFullPath(Path.Combine(Globals.s_applicationConfigPath, Globals.Laboratory.ConfigurationFile)) : null;
			var lines = new List<string>();
			var context = new WorkerContext { Id = Guid.NewGuid().ToString("N"), Directory = taskDirectory, Macro = Path.Combine(taskDirectory, "run.mcr"), OriginalMacro = macro,
				ReportName = Globals.Analysis.ReportName, OutputPath = Globals.s_applicationOutputPathCurrent, DataPath = Globals.s_applicationDataPathCurrent,
				ConfigurationPath = Globals.s_applicationConfigPath, MacroPath = Globals.s_applicationMacroPathCurrent, AsOf = Globals.s_clusterRunAsOfDate, MinimumIsolates = minimumIsolates,
				MinimumPercentage = minimumPercentage, NonResistant = nonResistant, IntrinsicResistance = quickAnalysis && Globals.Laboratory.UseDynamicBreakpoints && Globals.Laboratory.AMR_EngineConfig != null ? (bool?)Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules : null, Settings = settings };
			foreach (string raw in File.ReadLines(macro)) {
				string value = null;
				string dependency = null;
				// Dependencies are already in the plan, so the worker's macro does not carry them.
				if (MacroReportPlan.TryDirective(raw, "Depends upon", ref dependency)) continue;
				// Only the text before '(' is compared, so "Cluster alerts (x)" counts as "Cluster
				// alerts" and marks the context as a cluster study. Any study outside the list
				// throws.
				if (MacroReportPlan.TryDirective(raw, "Study", ref value)) {
					string study = value.Split('(')[0].Trim();
					context.ClusterStudy |= string.Equals(study, "Cluster alerts", StringComparison.OrdinalIgnoreCase);
					if (!new[] { "Isolate listing summary", "Resistance profiles summary", "Susceptibility summary", "RIS and test measurements", "%RIS", "Isolate alerts", "Cluster alerts" }.Contains(study, StringComparer.OrdinalIgnoreCase)) throw new InvalidDataException("This study has not been audited for isolated macro execution: " + study);
				}
				// Laboratory lines are never copied into run.mcr. Outside quick analysis, the line
				// must come before any kept line other than Macro name, and a second, different
				// laboratory throws.
				if (MacroReportPlan.TryDirective(raw, "Laboratory", ref value)) {
					if (!quickAnalysis) {
						if (lines.Any(previous => { string macroName = null; return !string.IsNullOrWhiteSpace(previous) && !previous.TrimStart().StartsWith("//", StringComparison.Ordinal) && !MacroReportPlan.TryDirective(previous, "Macro name", ref macroName); })) throw new InvalidDataException("A process batch macro must declare Laboratory before its analysis directives.");
						string candidate = Path.GetFullPath(Path.Combine(Globals.s_applicationConfigPath, MacroReportPlan.UnquotePath(value)));
						if (configurationPath != null && !SamePath(configurationPath, candidate)) throw new InvalidDataException("A process macro may use only one laboratory configuration.");
						configurationPath = candidate;
					}
					continue;
				}
				// Data paths are resolved against the current data path with the session key
				// filled in. They are collected in InputPaths so ValidateInputs can tie them to
				// producing macros. In quick analysis they are dropped in favor of the caller's
				// files.
				if (MacroReportPlan.TryDirective(raw, "Data file", ref value) || MacroReportPlan.TryDirective(raw, "Data files", ref value)) {
					if (!quickAnalysis) {
						string[] dataPaths = ParsePaths(value).Select(path => Path.GetFullPath(Path.Combine(Globals.s_applicationDataPathCurrent, path.Replace("{SessionKey}", Globals.SessionKey)))).ToArray();
						context.InputPaths.AddRange(dataPaths);
						lines.Add("Data files = " + string.Join(",", dataPaths.Select(Quote)));
					}
					continue;
				}
				if (MacroReportPlan.TryDirective(raw, "Output", ref value)) {
					int open = value.IndexOf('(');
					// An output must look like "Command (path)". For "Text File (out.txt)", open
					// is 10, the substring starts at 11 with length 19 - 10 - 2 = 7, and the path
					// is "out.txt".
					if (open < 0 || !value.EndsWith(")", StringComparison.Ordinal)) throw new InvalidDataException("Process macros require explicit file outputs.");
					string command = value.Substring(0, open).Trim();
					if (!string.Equals(command, "Text File", StringComparison.OrdinalIgnoreCase) && !string.Equals(command, "SQLite File", StringComparison.OrdinalIgnoreCase)) throw new InvalidDataException("Only audited Text and SQLite outputs are supported by process reports.");
					string originalOutputPath = MacroReportPlan.UnquotePath(value.Substring(open + 1, value.Length - open - 2).Trim());
					if (string.IsNullOrEmpty(Path.GetFileName(originalOutputPath))) throw new InvalidDataException("Process macro outputs require an explicit filename, not a directory.");
					// Resolve the output date tokens for the run's as-of date here so the
					// caller's real destination can be reserved before the workers start.
					originalOutputPath = Path.Combine(Path.GetDirectoryName(originalOutputPath), modAnalysisRoutines.MacroAnalyses.ResolveOutputDateTokens(Path.GetFileName(originalOutputPath), context.AsOf));
					// Inside the automatic epidemiology region, this placeholder database is
					// mapped as scratch. It stays in the worker and is never published or checked
					// for conflicts.
					bool epiScratch = epiRegion && string.Equals(Path.GetFileName(originalOutputPath), "{SessionKey}_Placeholder.sqlite", StringComparison.OrdinalIgnoreCase);
					lines.Add("Output = " + command + " (" + Quote(MapArtifact(context, originalOutputPath, epiScratch)) + ")");
				}
				else if (raw.TrimStart().StartsWith("Graph:", StringComparison.OrdinalIgnoreCase) && raw.Contains("=")) {
					int open = raw.IndexOf('('), style = raw.IndexOf('|', open + 1);
					if (style < 0) style = raw.LastIndexOf(')');
					if (open < 0 || style <= open || !raw.TrimEnd().EndsWith(")", StringComparison.Ordinal)) throw new InvalidDataException("Unsupported process graph directive.");
					string output = MacroReportPlan.UnquotePath(raw.Substring(open + 1, style - open - 1).Trim());
					lines.Add(raw.Substring(0, open + 1) + Quote(MapArtifact(context, output, false)) + raw.Substring(style));
				} else {
					// The directive name is the text before the first '='; lines without '=' use
					// the whole line.
					string name = raw.Split('=')[0];
					// Every reachable path-valued directive must be detected above and mapped;
					// unaudited path-like directives fail closed rather than escaping into
					// the caller's report family when processes run concurrently.
					if (!raw.TrimStart().StartsWith("//", StringComparison.Ordinal) && Regex.IsMatch(name, @"\b(file|files|path|paths)\b", RegexOptions.IgnoreCase | RegexOptions.CultureInvariant)) throw new InvalidDataException("Unaudited path-valued directive in process macro: " + name);
					lines.Add(raw);
				}
			}
			// Every path must end with a laboratory file that exists; there is no default.
			if (string.IsNullOrEmpty(configurationPath) || !File.Exists(configurationPath)) throw new FileNotFoundException("The active process macro laboratory was not found.", configurationPath);
			var resolved = new List<string> { "Laboratory = " + Quote(configurationPath) };
			if (quickAnalysis) {
				// inputs[0] is skipped, so at least one further entry is needed, and each must
				// exist on disk.
				if (inputs.Length < 2 || inputs.Skip(1).Any(input => input == null || !File.Exists(input.FullPath))) throw new InvalidDataException("Process macros require existing caller-selected data files.");
				context.InputPaths.AddRange(inputs.Skip(1).Select(input => Path.GetFullPath(input.FullPath)));
				resolved.Add("Data files = " + string.Join(",", context.InputPaths.Select(Quote)));
			}
			resolved.AddRange(lines);
			// One analysis is expected per BEGIN ANALYSIS line; a macro with three such lines
			// expects 3. A macro with none still expects 1.
			context.ExpectedAnalyses = Math.Max(1, lines.Count(line => string.Equals(line.Split('=')[0].Trim(), "BEGIN ANALYSIS", StringComparison.OrdinalIgnoreCase)));
			File.WriteAllLines(context.Macro, resolved);
			return context;
		}

		/// <summary>
		/// Maps a caller-visible output path to a file in the task's artifacts folder. The
		/// destination is made absolute under the current output path with the session key filled
		/// in, and directories are rejected. A destination already mapped in this context reuses
		/// its pattern, so repeated writes hit one artifact.
		/// </summary>
		static string MapArtifact(WorkerContext context, string path, bool scratch)
		{
			string destination = Path.GetFullPath(Path.Combine(Globals.s_applicationOutputPathCurrent, path.Replace("{SessionKey}", Globals.SessionKey)));
			if (string.IsNullOrEmpty(Path.GetFileName(path)) || Directory.Exists(destination)) throw new InvalidDataException("Process macro outputs require an explicit filename, not a directory.");
			var existing = context.Mappings.FirstOrDefault(mapping => SamePath(mapping.Destination, destination));
			if (existing != null) return Path.Combine(context.Directory, "artifacts", existing.Pattern);
			// The name is "a", a three-digit mapping index, and the cleaned file name. The third
			// mapping of "{SessionKey}_Placeholder.sqlite" becomes "a002_Placeholder.sqlite". A
			// {RowVariable} placeholder survives in both pattern and destination for Matches and
			// ExpandDestination.
			string pattern = "a" + context.Mappings.Count.ToString("D3", CultureInfo.InvariantCulture) + "_" + Path.GetFileName(path).Replace("{SessionKey}_", "").Replace("{SessionKey}", "artifact");
			context.Mappings.Add(new ArtifactMapping { Pattern = pattern, Destination = destination, Scratch = scratch });
			return Path.Combine(context.Directory, "artifacts", pattern);
		}

		static IEnumerable<string> ParsePaths(string text)
		{
			string[] fields = Array.Empty<string>();
			int start = 0;
			Misc.ParseDelimitedLine(text, ",", true, ref start, ref fields, 0, true);
			// The field at index 0 of the parsed list is not treated as a path.
			return fields.Skip(1).Select(MacroReportPlan.UnquotePath).ToArray();
		}

		/// <summary>
		/// Captures every application setting in serialized form for workers. Path settings are
		/// replaced by the parent's path globals, and each of those directories must exist.
		/// Settings that serialize to null are left out, so the worker keeps its own value for
		/// them. Binary values travel as base64.
		/// </summary>
		static List<SettingValue> SnapshotSettings()
		{
			var paths = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase) {
				["DataPath"] = Globals.s_applicationDataPathDefault,
				["OutputPath"] = Globals.s_applicationOutputPathDefault,
				["MacroPath"] = Globals.s_applicationMacroPathDefault,
				["ConfigurationPath"] = Globals.s_applicationConfigPath,
				["CodePath"] = Globals.s_applicationCodePath,
				["LanguagePath"] = Globals.s_applicationLanguagePath,
				["DocumentPath"] = Globals.s_applicationDocumentPath
			};
			if (paths.Values.Any(path => string.IsNullOrEmpty(path) || !Directory.Exists(path))) throw new DirectoryNotFoundException("A captured worker settings directory does not exist.");
			var values = new List<SettingValue>();
			foreach (SettingsProperty setting in CALNEVIO.Properties.Settings.Default.Properties) {
				var snapshot = new SettingsPropertyValue(setting) { PropertyValue = paths.TryGetValue(setting.Name, out string path) ? path : CALNEVIO.Properties.Settings.Default[setting.Name] };
				object serialized = snapshot.SerializedValue;
				if (serialized == null) continue;
				if (!(serialized is string) && !(serialized is byte[])) throw new InvalidDataException("Unsupported worker setting serialization: " + setting.Name);
				values.Add(new SettingValue { Name = setting.Name, Value = serialized as byte[] != null ? Convert.ToBase64String((byte[])serialized) : (string)serialized, Binary = serialized is byte[] });
			}
			return values;
		}

		/// <summary>
		/// Creates a run root named "wm-" plus 12 hex characters under the temp path. All workers
		/// are placed in one job object, which the finally block terminates, so no worker outlives
		/// this call.
		/// </summary>
		static void Run(MacroReportPlan plan, string caller, FileNameInfo[] inputs, int maximumWorkers, bool continueOnErrors, int minimumIsolates, int minimumPercentage, bool nonResistant, bool epiRegion, Action<string> progress)
		{
			string root = Path.Combine(Path.GetTempPath(), "wm-" + Guid.NewGuid().ToString("N").Substring(0, 12));
			var workers = new List<RunningWorker>();
			var disposables = new List<IDisposable>();
			using (ReportPerformance.Measure("macro-region"))
			using (var job = new OwnedProcessJob()) {
				int peak = 0;
				Directory.CreateDirectory(root);
				try {
					var settings = SnapshotSettings();
					// Each plan entry gets a two-digit task directory, "00", "01" and so on. All
					// contexts are prepared and validated before any process starts, so one bad
					// macro stops the run without partial output.
					var contexts = plan.Entries.Select((entry, index) => Prepare(Path.Combine(root, index.ToString("D2", CultureInfo.InvariantCulture)), entry.Path, caller, inputs, minimumIsolates, minimumPercentage, nonResistant, epiRegion, settings)).ToArray();
					ValidateOutputs(contexts);
					var producerInputs = ValidateInputs(plan, contexts);
					// The plan is rebuilt with the indices of cluster-alert macros, which can add
					// ordering between them beyond the declared dependencies.
					plan = new MacroReportPlan(plan.Entries.Select(entry => entry.Path), Enumerable.Range(0, contexts.Length).Where(index => contexts[index].ClusterStudy));
					// The caller already reserved its own destinations. Claim every
					// caller-visible path for the run's lifetime and publish each product
					// only after validation, avoiding concurrent replacement or traversal
					// of a parent or child output directory.
					foreach (string destination in contexts.SelectMany(context => context.Mappings).Where(mapping => !mapping.Scratch).Select(mapping => mapping.Destination).Distinct(StringComparer.OrdinalIgnoreCase).OrderBy(path => path, StringComparer.OrdinalIgnoreCase))
						disposables.Add(SharedResourceLock.TryAcquireOrNull("destination", SharedResourceLock.NormalizePath(destination), TimeSpan.Zero) ?? throw new OutputDestinationInUseException(destination));
					var publishedProducts = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
					// The status codes are 0 pending, 1 running, 2 succeeded, 3 failed and 4
					// blocked. The loop runs while anything is pending or running.
					var status = new int[contexts.Length];
					bool stop = false;
					WorkerResult previousProfiles = null;
					while (status.Any(value => value == 0 || value == 1)) {
						if (Globals.CancelAnalysis) throw new OperationCanceledException("Report macro execution was cancelled.");
						// Iterates over a copy because each finished worker is removed in the
						// finally block.
						foreach (var worker in workers.ToList().Where(worker => worker.Process.HasExited)) {
							int index = worker.Index;
							try {
								worker.FinishStreams();
								if (worker.Process.ExitCode != 0) throw new InvalidDataException("Macro worker exited with code " + worker.Process.ExitCode + ".");
								var result = ValidateResult(contexts[index]);
								// In quick analysis, each worker's drug profile state must agree
								// with the first one accepted before it is copied into the
								// globals.
								if (caller == "QUICK_ANALYSIS") ApplyProfiles(result, ref previousProfiles);
								Import(contexts[index], result);
								// Carries the cluster count forward so the next cluster study
								// starts from it as its ClusterOffset.
								if (contexts[index].ClusterStudy) Globals.s_saTScanClusterCount = result.ClusterCount;
								foreach (Artifact artifact in result.Artifacts) publishedProducts.Add(artifact.Destination);
								status[index] = 2;
							} catch (Exception ex) when (ex is InvalidDataException || ex is IOException || ex is SerializationException || ex is InvalidOperationException || ex is AggregateException) {
								status[index] = 3;
								worker.Dispose();
								PreserveDiagnostics(contexts[index], index);
								Console.Error.WriteLine("Report macro " + (index + 1) + " failed: " + ex.Message);
								Globals.s_batchModeExitCode = 1;
								if (!continueOnErrors) stop = true;
							} finally {
								worker.Dispose();
								workers.Remove(worker);
							}
						}
						for (int index = 0; index < contexts.Length; index++) {
							if (status[index] != 0) continue;
							// Blocking cascades because status 4 also counts as a failure. If A
							// fails, B, which depends on A, becomes 4, and C, which depends on B,
							// becomes 4 in the same pass when its index is higher.
							if (stop || plan.Entries[index].Prerequisites.Any(prerequisite => status[prerequisite] >= 3)) {
								status[index] = 4;
								Console.Error.WriteLine("Report macro " + (index + 1) + " was blocked by a failed prerequisite or report stop policy.");
								continue;
							}
							// A task waits while the worker limit is reached or until every
							// prerequisite has succeeded.
							if (workers.Count >= maximumWorkers || !plan.Entries[index].Prerequisites.All(prerequisite => status[prerequisite] == 2)) continue;
							// An input produced inside the scope must have been published by this
							// run. A file left on disk by an earlier run does not satisfy it.
							if (producerInputs[index].Any(path => !publishedProducts.Contains(path))) {
								status[index] = 4;
								Globals.s_batchModeExitCode = 1;
								stop = !continueOnErrors;
								Console.Error.WriteLine("Report macro " + (index + 1) + " requires a prerequisite artifact that was not produced; existing files are not accepted as results.");
								continue;
							}
							try {
								if (progress != null) progress(Globals.Analysis.ReportName + " - " + Path.GetFileNameWithoutExtension(contexts[index].OriginalMacro));
								if (Globals.CancelAnalysis) throw new OperationCanceledException("Report macro execution was cancelled.");
								// The worker must report a cluster count no lower than this
								// offset, which ValidateResult checks.
								if (contexts[index].ClusterStudy) contexts[index].ClusterOffset = Globals.s_saTScanClusterCount;
								workers.Add(new RunningWorker(index, contexts[index], job));
								peak = Math.Max(peak, workers.Count);
								status[index] = 1;
							} catch (Exception ex) when (ex is IOException || ex is Win32Exception || ex is InvalidOperationException) {
								status[index] = 3;
								Console.Error.WriteLine("Report macro " + (index + 1) + " could not start: " + ex.Message);
								Globals.s_batchModeExitCode = 1;
								stop = !continueOnErrors;
							}
						}
						// Stopping with workers still running throws. The finally block then
						// terminates the job, which ends those processes.
						if (stop && workers.Count > 0) throw new InvalidOperationException("The report stopped after a macro failure.");
						if (workers.Count > 0) {
							// Keeps the window responsive while polling every 100 ms.
							Application.DoEvents();
							Thread.Sleep(100);
						}
					}
					// With continueOnErrors, failures leave exit code 1 but do not throw.
					if (status.Any(value => value >= 3) && !continueOnErrors) throw new InvalidOperationException("The process report did not complete successfully.");
				} finally {
					try {
						try {
							// Terminating first ends any process still running before the waits
							// below.
							job.Terminate();
							job.RecordMetrics(peak);
						} finally {
							job.Dispose();
							var cleanupFailures = new List<Exception>();
							bool cleanupComplete = true;
							foreach (var worker in workers) {
								try {
									// Each remaining worker gets up to 30 seconds to exit before
									// its output is drained.
									if (!worker.Process.WaitForExit(30000)) {
										cleanupComplete = false;
										throw new TimeoutException("An owned macro process did not exit after cancellation.");
									}
									worker.FinishStreams();
								}
								catch (Exception ex) when (ex is TimeoutException || ex is IOException || ex is AggregateException || ex is InvalidOperationException) {
									cleanupFailures.Add(ex);
								}
								finally {
									worker.Dispose();
								}
							}
							// The run root is deleted only when every worker exited. Otherwise it
							// stays, and its path is named in the exception.
							if (cleanupComplete) Directory.Delete(root, true);
							if (cleanupFailures.Count > 0) throw new AggregateException("Macro worker cleanup failed; run directory: " + root, cleanupFailures);
						}
					} finally {
						// Destination locks are released last, after products are published and
						// processes are gone.
						foreach (var disposable in disposables) disposable.Dispose();
					}
				}
			}
		}

		/// <summary>
		/// Compares each non-scratch destination with those of every earlier context, in both
		/// directions through Matches. "out_{RowVariable}.txt" in one macro and "out_A.txt" in
		/// another therefore conflict. Repeats within one context were already merged by
		/// MapArtifact.
		/// </summary>
		static void ValidateOutputs(WorkerContext[] contexts)
		{
			for (int left = 0; left < contexts.Length; left++) {
				foreach (var mapping in contexts[left].Mappings.Where(mapping => !mapping.Scratch)) {
					foreach (var other in contexts.Take(left).SelectMany(context => context.Mappings).Where(other => !other.Scratch))
						if (Matches(mapping.Destination, other.Destination) || Matches(other.Destination, mapping.Destination)) throw new InvalidDataException("Process report output writers conflict: " + mapping.Destination);
				}
			}
		}

		/// <summary>
		/// Returns, for each macro, the inputs that another in-scope macro produces. The producer
		/// must be a transitive prerequisite, and the output must not be scratch. Inputs no macro
		/// produces are external and left out. Run uses these lists to require that the producer
		/// actually published.
		/// </summary>
		static List<string>[] ValidateInputs(MacroReportPlan plan, WorkerContext[] contexts)
		{
			var accepted = contexts.Select(_ => new List<string>()).ToArray();
			for (int index = 0; index < contexts.Length; index++) {
				var ancestors = new HashSet<int>();
				Action<int> addAncestors = null;
				// Collects the transitive prerequisites; the set stops a recursion from revisiting
				// an entry.
				addAncestors = ancestor => {
					foreach (int prerequisite in plan.Entries[ancestor].Prerequisites) if (ancestors.Add(prerequisite)) addAncestors(prerequisite);
				};
				addAncestors(index);
				foreach (string input in contexts[index].InputPaths) {
					for (int producer = 0; producer < contexts.Length; producer++) {
						if (!contexts[producer].Mappings.Any(mapping => Matches(mapping.Destination, input))) continue;
						if (!ancestors.Contains(producer) || contexts[producer].Mappings.Any(mapping => mapping.Scratch && Matches(mapping.Destination, input))) throw new InvalidDataException("A process macro input requires an explicit in-scope producer dependency and a published, non-scratch output.");
						accepted[index].Add(input);
					}
				}
			}
			return accepted;
		}

		/// <summary>
		/// Accepts a result only if it is version 1 and carries this context's id. Its session must
		/// be a GUID different from the parent's, and the analysis counts must match. Cluster
		/// counts may only grow, and only in cluster studies. Every artifact must be a bare file
		/// name that maps to a non-scratch pattern and expands to its stated destination. Its
		/// completed copy must match the recorded length and SHA-256.
		/// </summary>
		static WorkerResult ValidateResult(WorkerContext context)
		{
			var result = Read<WorkerResult>(Path.Combine(context.Directory, "result.json"));
			if (result.Version != 1 || result.Id != context.Id || !Guid.TryParse(result.Session, out _) || result.Session == Globals.SessionKey || result.Analyses != context.ExpectedAnalyses || result.Analyses <= 0 || result.NoDataAnalyses < 0 || result.NoDataAnalyses > result.Analyses || result.Artifacts == null || result.RequiredArtifacts == null) throw new InvalidDataException("Invalid or incomplete macro worker result.");
			if (result.ClusterCount < context.ClusterOffset || (!context.ClusterStudy && result.ClusterCount != 0)) throw new InvalidDataException("Unexpected macro worker cluster-state mutation.");
			foreach (string required in result.RequiredArtifacts) {
				var mapping = MatchMapping(context.Mappings, required);
				if (!mapping.Scratch && !result.Artifacts.Any(artifact => string.Equals(artifact.Name, required, StringComparison.OrdinalIgnoreCase))) throw new InvalidDataException("A required worker product is missing from its completion record.");
			}
			var destinations = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
			foreach (var artifact in result.Artifacts) {
				if (string.IsNullOrEmpty(artifact.Name) || Path.GetFileName(artifact.Name) != artifact.Name) throw new InvalidDataException("Worker artifact is outside its handoff directory.");
				var mapping = MatchMapping(context.Mappings, artifact.Name);
				string copy = Path.Combine(context.Directory, "completed", artifact.Name);
				if (mapping.Scratch || !SamePath(ExpandDestination(mapping, artifact.Name), artifact.Destination) || !destinations.Add(artifact.Destination) || !File.Exists(copy) || new FileInfo(copy).Length != artifact.Length || Hash(copy) != artifact.Hash) throw new InvalidDataException("Worker artifact validation failed.");
			}
			return result;
		}

		/// <summary>
		/// Copies each product to a hidden ".partial" file in the destination's folder, then
		/// replaces or moves it into place, so the destination changes in one step. The staged file
		/// is removed if anything fails. Destinations under the session's temp prefix are
		/// registered as temp files.
		/// </summary>
		static void Import(WorkerContext context, WorkerResult result)
		{
			// Every validated product belongs to one completed macro unit.
			foreach (var artifact in result.Artifacts) {
				string copy = Path.Combine(context.Directory, "completed", artifact.Name), staged = Path.Combine(Path.GetDirectoryName(artifact.Destination), "." + Guid.NewGuid().ToString("N") + ".partial");
				try {
					File.Copy(copy, staged);
					if (File.Exists(artifact.Destination)) File.Replace(staged, artifact.Destination, null);
					else File.Move(staged, artifact.Destination);
				} finally {
					if (File.Exists(staged)) File.Delete(staged);
				}
				if (artifact.Destination.StartsWith(Globals.TemporaryFilesPath + Globals.SessionKey + "_", StringComparison.OrdinalIgnoreCase)) FileHelper.AddTempFile(Path.GetFileName(artifact.Destination), Globals.s_tempFiles, Globals.TemporaryFilesPath, null, true);
			}
		}

		/// <summary>
		/// Copies whichever of the three logs exist into a per-session, per-index folder under the
		/// application's Log directory. An existing copy from an earlier run is overwritten.
		/// </summary>
		static void PreserveDiagnostics(WorkerContext context, int index)
		{
			string preserved = Path.Combine(Globals.ApplicationPath, "Log", "Macro workers", Globals.SessionKey, index.ToString("D2", CultureInfo.InvariantCulture));
			Directory.CreateDirectory(preserved);
			foreach (string name in new[] { "stdout.log", "stderr.log", "error.log" }) {
				string source = Path.Combine(context.Directory, name);
				if (File.Exists(source)) File.Copy(source, Path.Combine(preserved, name), true);
			}
			Console.Error.WriteLine("Worker diagnostics: " + preserved);
		}

		/// <summary>
		/// Dimensions must match the parent's profile arrays, and every drug index must fall within
		/// s_labDrugs. The matrix is unflattened row by row, so with 4 columns, row 2, column 1
		/// comes from index 9.
		/// </summary>
		static void ApplyProfiles(WorkerResult result, ref WorkerResult previous)
		{
			if (result.ProfilePrimary == null || result.ProfileTotal == null || result.ProfileDrugs == null || result.ProfileRows != Globals.s_profileDrugs.GetLength(0) || result.ProfileColumns != Globals.s_profileDrugs.GetLength(1) || result.ProfileDrugs.Length != result.ProfileRows * result.ProfileColumns || result.ProfilePrimary.Length != Globals.s_numProfileDrugsPrimary.Length || result.ProfileTotal.Length != Globals.s_numProfileDrugsTotal.Length || result.ProfileDrugs.Any(drug => drug < 0 || drug >= Globals.s_labDrugs.Length)) throw new InvalidDataException("Worker profile state is invalid.");
			if (previous != null && (!previous.ProfilePrimary.SequenceEqual(result.ProfilePrimary) || !previous.ProfileTotal.SequenceEqual(result.ProfileTotal) || !previous.ProfileDrugs.SequenceEqual(result.ProfileDrugs))) throw new InvalidDataException("Worker profile definitions disagree.");
			previous = result;
			Globals.s_numProfileDrugsPrimary = result.ProfilePrimary;
			Globals.s_numProfileDrugsTotal = result.ProfileTotal;
			for (int row = 0; row < result.ProfileRows; row++)
				for (int column = 0; column < result.ProfileColumns; column++) Globals.s_profileDrugs[row, column] = result.ProfileDrugs[row * result.ProfileColumns + column];
		}

		static ArtifactMapping MatchMapping(IEnumerable<ArtifactMapping> mappings, string name)
		{
			// Zero matches, or several, both throw, so a stray or ambiguous file never passes.
			var matches = mappings.Where(mapping => Matches(mapping.Pattern, name)).ToList();
			if (matches.Count != 1) throw new InvalidDataException("Unexpected or ambiguous macro worker artifact.");
			return matches[0];
		}

		/// <summary>
		/// Supports at most one {RowVariable} wildcard. Pattern "a000_r_{RowVariable}.txt" matches
		/// "a000_r_North.txt". The length check keeps the prefix and suffix from overlapping, and a
		/// pattern with two placeholders matches nothing.
		/// </summary>
		static bool Matches(string pattern, string value)
		{
			var parts = pattern.Split(new[] { "{RowVariable}" }, StringSplitOptions.None);
			if (parts.Length == 1) return string.Equals(pattern, value, StringComparison.OrdinalIgnoreCase);
			return parts.Length == 2 && value.Length >= parts[0].Length + parts[1].Length && value.StartsWith(parts[0], StringComparison.OrdinalIgnoreCase) && value.EndsWith(parts[1], StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// Takes the text between the pattern's prefix and suffix and puts it into the destination.
		/// For "a000_r_North.txt", this gives "North", and "r_{RowVariable}.txt" becomes
		/// "r_North.txt". The name must already match the pattern.
		/// </summary>
		static string ExpandDestination(ArtifactMapping mapping, string name)
		{
			var parts = mapping.Pattern.Split(new[] { "{RowVariable}" }, StringSplitOptions.None);
			if (parts.Length == 1) return mapping.Destination;
			string state = name.Substring(parts[0].Length, name.Length - parts[0].Length - parts[1].Length);
			return mapping.Destination.Replace("{RowVariable}", state);
		}

		static string Hash(string path)
		{
			// Returns the SHA-256 of the file's bytes as base64, which is how Artifact.Hash is
			// stored and compared.
			using (var sha = SHA256.Create()) using (var stream = File.OpenRead(path)) return Convert.ToBase64String(sha.ComputeHash(stream));
		}

		/// <summary>
		/// Unquotes first, so an already quoted path is not quoted twice.
		/// </summary>
		static string Quote(string path) { return "\"" + MacroReportPlan.UnquotePath(path) + "\""; }
		/// <summary>
		/// Compares full paths case-insensitively after normalizing relative parts.
		/// </summary>
		static bool SamePath(string first, string second) { return string.Equals(Path.GetFullPath(first), Path.GetFullPath(second), StringComparison.OrdinalIgnoreCase); }
		static T Read<T>(string path) { using (var stream = File.OpenRead(path)) return (T)new DataContractJsonSerializer(typeof(T)).ReadObject(stream); }
		/// <summary>
		/// CreateNew makes writing over an existing context or result file an error.
		/// </summary>
		static void Write<T>(string path, T value) { using (var stream = new FileStream(path, FileMode.CreateNew, FileAccess.Write, FileShare.None)) new DataContractJsonSerializer(typeof(T)).WriteObject(stream, value); }

		/// <summary>
		/// Carries one setting in its serialized form. When Binary is true, Value holds base64
		/// bytes.
		/// </summary>
		[DataContract] internal sealed class SettingValue { [DataMember] public string Name, Value; [DataMember] public bool Binary; }
		/// <summary>
		/// Written by the parent to context.json and read back by the worker. Both sides require
		/// Version 1.
		/// </summary>
		[DataContract] internal sealed class WorkerContext {
			[DataMember] public int Version = 1;
			[DataMember] public string Id, Directory, Macro, OriginalMacro, ReportName, OutputPath, DataPath, ConfigurationPath, MacroPath;
			[DataMember] public List<string> InputPaths = new List<string>();
			[DataMember] public List<ArtifactMapping> Mappings = new List<ArtifactMapping>();
			[DataMember] public List<SettingValue> Settings;
			[DataMember] public DateTime AsOf;
			[DataMember] public bool? IntrinsicResistance;
			[DataMember] public int MinimumIsolates, MinimumPercentage;
			[DataMember] public bool NonResistant;
			[DataMember] public int ExpectedAnalyses;
			[DataMember] public bool ClusterStudy;
			[DataMember] public int ClusterOffset;
		}
		/// <summary>
		/// Pattern is the file name under artifacts, possibly with {RowVariable}. Destination is
		/// the caller-visible path. Scratch files are never published.
		/// </summary>
		[DataContract] internal sealed class ArtifactMapping { [DataMember] public string Pattern, Destination; [DataMember] public bool Scratch; }
		/// <summary>
		/// Describes one published product, with the length and base64 SHA-256 of its completed
		/// copy.
		/// </summary>
		[DataContract] internal sealed class Artifact { [DataMember] public string Name, Destination, Hash; [DataMember] public long Length; }
		/// <summary>
		/// Written by the worker to result.json; the profile fields are used only for quick
		/// analysis.
		/// </summary>
		[DataContract] internal sealed class WorkerResult { [DataMember] public int Version = 1; [DataMember] public string Id, Session; [DataMember] public int Analyses, NoDataAnalyses, ClusterCount; [DataMember] public string[] RequiredArtifacts; [DataMember] public int[] ProfilePrimary, ProfileTotal, ProfileDrugs; [DataMember] public int ProfileRows, ProfileColumns; [DataMember] public List<Artifact> Artifacts = new List<Artifact>(); }

		/// <summary>
		/// The constructor writes the context, opens the logs, starts the process, assigns it to
		/// the job, begins draining output, and only then writes the "start" file the worker waits
		/// for. Any failure kills a started process and disposes everything.
		/// </summary>
		sealed class RunningWorker : IDisposable
		{
			readonly FileStream stdout;
			readonly FileStream stderr;
			readonly Task outputDrain;
			readonly Task errorDrain;
			internal int Index { get; }
			internal Process Process { get; }

			internal RunningWorker(int index, WorkerContext context, OwnedProcessJob job)
			{
				Index = index;
				// The only argument is the quoted run.mcr path, which InitializeWorker compares
				// with the context's Macro.
				Process = new Process { StartInfo = new ProcessStartInfo(Path.Combine(Globals.ApplicationPath, "CALNEVIO.exe"), MacroProcessReport.Quote(context.Macro)) { UseShellExecute = false, CreateNoWindow = true, RedirectStandardOutput = true, RedirectStandardError = true, WorkingDirectory = Environment.CurrentDirectory } };
				Process.StartInfo.EnvironmentVariables[MacroProcessReport.WorkerVariable] = Path.Combine(context.Directory, "context.json");
				bool started = false;
				try {
					MacroProcessReport.Write(Path.Combine(context.Directory, "context.json"), context);
					// CreateNew makes a second launch in the same task directory an error.
					// FileShare.Read lets the logs be read while the worker runs.
					stdout = new FileStream(Path.Combine(context.Directory, "stdout.log"), FileMode.CreateNew, FileAccess.Write, FileShare.Read);
					stderr = new FileStream(Path.Combine(context.Directory, "stderr.log"), FileMode.CreateNew, FileAccess.Write, FileShare.Read);
					started = Process.Start();
					if (!started) throw new InvalidOperationException("Unable to start CALNEVIO macro worker.");
					job.Assign(Process);
					// Copies redirected output in the background, so a full pipe cannot stall the
					// worker.
					outputDrain = Process.StandardOutput.BaseStream.CopyToAsync(stdout);
					errorDrain = Process.StandardError.BaseStream.CopyToAsync(stderr);
					File.WriteAllText(Path.Combine(context.Directory, "start"), string.Empty);
					ReportPerformance.RecordCounters("worker-start:" + context.Directory, index, Process.Id);
				}
				catch {
					if (started && !Process.HasExited) { Process.Kill(); Process.WaitForExit(); }
					stdout?.Dispose(); stderr?.Dispose(); Process.Dispose();
					throw;
				}
			}
			/// <summary>
			/// Waits for both copies to reach the end of the worker's output, then flushes. A copy
			/// error surfaces as an AggregateException, which Run catches.
			/// </summary>
			internal void FinishStreams() { Task.WaitAll(outputDrain, errorDrain); stdout.Flush(); stderr.Flush(); }
			public void Dispose() { stdout.Dispose(); stderr.Dispose(); Process.Dispose(); }
		}
	}
}
