// Stand-in for SaTScan's batch program SaTScanBatch.exe (an outside program that is not here), written from what
// CALNEVIO writes for it (modSatScanRoutines: parameter file, case, population and coordinates files, command line)
// and reads back (the .col.txt and .gis.txt files). It computes two models: space-time permutation (ModelType=2) and
// discrete Poisson (ModelType=0, expected cases by population, or per location with SpatialAdjustmentType=1); for
// any other model or analysis it says so in the results file and writes no cluster file.
// Spatial windows are the single locations of the case file (CALNEVIO's coordinates file spaces them 2 apart with a
// distance limit of 1), and all locations together ("All") for a purely temporal analysis (AnalysisType 2, 6) or with
// IncludePurelyTemporal=y. Temporal windows are 1 to MaxTemporalSize time aggregation units; prospective analyses
// (AnalysisType 4, 6) scan only windows ending on the end date. A window's observed (c) and expected (E) cases of C
// give its log-likelihood ratio c ln(c/E) + (C-c) ln((C-c)/(C-E)) when c > E and c >= MinimumCasesInHighRateClusters.
// The best window of each location is a cluster (numbered by falling LLR, none sharing a location); its p-value is its
// rank among the largest LLRs of MonteCarloReps data sets randomised as the model says (fixed seed): the cases' dates
// permuted (permutation), the cases placed by the expected shares (Poisson). Prospective runs also give the
// recurrence interval in days, 1/p analyses of one time unit each.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace SaTScanBatch
{
    internal static class Program
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        private static int Main(string[] args)
        {
            if (args.Length == 0 || !File.Exists(args[0].Trim('"')))
            {
                Console.Error.WriteLine("SaTScan stand-in: the parameter file was not found.");
                return 1;
            }
            // key=value lines of the parameter file; --Key value pairs of the command line take precedence
            var p = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string line in File.ReadLines(args[0].Trim('"')).Where(l => l.Contains("=") && !l.StartsWith(";")))
                p[line.Substring(0, line.IndexOf('=')).Trim()] = line.Substring(line.IndexOf('=') + 1).Trim();
            for (int a = 1; a + 1 < args.Length; a += 2) p[args[a].TrimStart('-')] = args[a + 1].Trim('"');
            string Get(string key) => p.TryGetValue(key, out string v) ? v : string.Empty;
            string results = Get("ResultsFile");
            if (results.Length == 0)
            {
                Console.Error.WriteLine("SaTScan stand-in: the parameter file names no results file.");
                return 1;
            }
            int model = Int(Get("ModelType")), analysis = Int(Get("AnalysisType"));
            var report = new List<string> { "SaTScan stand-in (CALNEVIO): space-time permutation and discrete Poisson scan of single locations and all locations together." };
            if ((model != 0 && model != 2) || analysis < 2 || analysis > 6 || analysis == 5)
            {
                report.Add($"Model type {Get("ModelType")} with analysis type {Get("AnalysisType")} is not computed by this stand-in: no cluster file is written.");
                File.WriteAllLines(results, report);
                return 0;
            }
            DateTime start = Date(Get("StartDate")), end = Date(Get("EndDate"));
            bool prospective = analysis == 4 || analysis == 6, temporal = analysis == 2 || analysis == 6;

            // time aggregation intervals, counted back from the end date (the first one may be shorter)
            int unit = Int(Get("TimeAggregationUnits")), step = Math.Max(1, Int(Get("TimeAggregationLength")));
            var starts = new List<DateTime>();
            for (DateTime hi = end.AddDays(1); hi > start;)
            {
                DateTime lo = unit == 1 ? hi.AddYears(-step) : unit == 2 ? hi.AddMonths(-step) : hi.AddDays(-step);
                starts.Insert(0, hi = lo < start ? start : lo);
            }
            int n = starts.Count;
            DateTime IntervalEnd(int i) => i + 1 < n ? starts[i + 1].AddDays(-1) : end;
            double[] length = Enumerable.Range(0, n).Select(i => (IntervalEnd(i) - starts[i]).TotalDays + 1).ToArray();
            int maxLength = Get("MaxTemporalSizeInterpretation") == "0" ? (int)(n * Dbl(Get("MaxTemporalSize")) / 100) : Int(Get("MaxTemporalSize"));
            int minCases = Math.Max(1, Int(Get("MinimumCasesInHighRateClusters"))), reps = Int(Get("MonteCarloReps"));
            if (maxLength < 1)
            {
                Console.Error.WriteLine("SaTScan stand-in: the maximum temporal cluster size must be at least one time unit.");
                return 1;
            }

            // cases per location and interval (dates outside the study period are left out)
            var locations = new List<string>();
            var cases = new List<(int z, int i)>();
            foreach (string[] f in File.ReadLines(Get("CaseFile")).Select(Fields).Where(f => f.Length >= 3))
            {
                DateTime d = Date(f[2]);
                if (d < start || d > end) continue;
                if (!locations.Contains(f[0])) locations.Add(f[0]);
                cases.AddRange(Enumerable.Repeat((locations.IndexOf(f[0]), starts.FindLastIndex(s => s <= d)), Int(f[1])));
            }
            int L = locations.Count, C = cases.Count;
            int[,] observed = Count(cases, L, n);
            double[] byLocation = Enumerable.Range(0, L).Select(z => (double)cases.Count(c => c.z == z)).ToArray();
            double[] byInterval = Enumerable.Range(0, n).Select(i => (double)cases.Count(c => c.i == i)).ToArray();
            var population = new Dictionary<string, double>();
            if (model == 0 && Get("PopulationFile").Length > 0)
                foreach (string[] f in File.ReadLines(Get("PopulationFile")).Select(Fields).Where(f => f.Length >= 3)) population[f[0]] = Dbl(f[2]);
            bool byPopulation = model == 0 && population.Count > 0 && Get("SpatialAdjustmentType") != "1";
            if (byPopulation && locations.FirstOrDefault(l => !population.ContainsKey(l)) is string missing)
            {
                Console.Error.WriteLine($"SaTScan stand-in: location {missing} of the case file has no population.");
                return 1;
            }
            double total = length.Sum(), people = byPopulation ? locations.Sum(l => population[l]) : 1;
            var expected = new double[L, n];
            for (int z = 0; z < L; z++)
                for (int i = 0; i < n; i++)
                    expected[z, i] = model == 2 ? byLocation[z] * byInterval[i] / C
                        : byPopulation ? C * population[locations[z]] / people * length[i] / total : byLocation[z] * length[i] / total;

            // the windows' locations: each location alone, all of them together
            var regions = new List<int[]>();
            if (!temporal) regions.AddRange(Enumerable.Range(0, L).Select(z => new[] { z }));
            if (temporal || Get("IncludePurelyTemporal") == "y") regions.Add(Enumerable.Range(0, L).ToArray());
            double[][] regionExpected = regions.Select(r => Enumerable.Range(0, n).Select(i => r.Sum(z => expected[z, i])).ToArray()).ToArray();

            // the best window of each region: (LLR, first and last interval, observed, expected)
            (double llr, int i1, int i2, int c, double e)[] Scan(int[,] counts)
            {
                var best = new (double llr, int i1, int i2, int c, double e)[regions.Count];
                for (int r = 0; r < regions.Count; r++)
                {
                    int[] sum = Enumerable.Range(0, n).Select(i => regions[r].Sum(z => counts[z, i])).ToArray();
                    for (int i2 = prospective ? n - 1 : 0; i2 < n; i2++)
                    {
                        int c = 0; double e = 0;
                        for (int i1 = i2; i1 >= 0 && i1 > i2 - maxLength; i1--)
                        {
                            c += sum[i1]; e += regionExpected[r][i1];
                            double llr = c > e + 1e-9 && c >= minCases ? c * Math.Log(c / e) + (C > c ? (C - c) * Math.Log((C - c) / (C - e)) : 0) : 0;
                            if (llr > best[r].llr) best[r] = (llr, i1, i2, c, e);
                        }
                    }
                }
                return best;
            }
            var found = Scan(observed);

            // Monte Carlo: the largest LLR of each randomised data set
            var random = new Random(12345678);
            var simulated = new double[reps];
            int[] dates = cases.Select(c => c.i).ToArray();
            // Poisson: each location's cases over its intervals, or all cases over all cells, by the expected shares
            var strata = (byPopulation ? new[] { -1 } : Enumerable.Range(0, L)).Select(z => (cells: Enumerable.Range(0, L).Where(y => z < 0 || y == z)
                .SelectMany(y => Enumerable.Range(0, n).Select(i => (z: y, i))).ToArray(), count: z < 0 ? C : (int)byLocation[z])).ToArray();
            var shares = strata.Select(s => { double a = 0; return s.cells.Select(c => a += expected[c.z, c.i]).ToArray(); }).ToArray();
            for (int rep = 0; rep < reps; rep++)
            {
                var placed = new List<(int z, int i)>(C);
                if (model == 2)
                {
                    for (int k = C - 1; k > 0; k--) { int j = random.Next(k + 1); (dates[k], dates[j]) = (dates[j], dates[k]); }
                    placed.AddRange(cases.Select((c, k) => (c.z, dates[k])));
                }
                else
                    for (int s = 0; s < strata.Length; s++)
                        for (int k = 0; k < strata[s].count; k++)
                        {
                            int at = Array.BinarySearch(shares[s], random.NextDouble() * shares[s][shares[s].Length - 1]);
                            placed.Add(strata[s].cells[Math.Min(at < 0 ? ~at : at, shares[s].Length - 1)]);
                        }
                simulated[rep] = Scan(Count(placed, L, n)).Select(b => b.llr).DefaultIfEmpty().Max();
            }

            // clusters by falling LLR, each sharing no location with one before it
            var clusters = new List<(int r, (double llr, int i1, int i2, int c, double e) w, double pValue)>();
            foreach (int r in Enumerable.Range(0, regions.Count).Where(r => found[r].llr > 0).OrderByDescending(r => found[r].llr))
                if (!clusters.Any(k => regions[k.r].Intersect(regions[r]).Any()))
                    clusters.Add((r, found[r], (1.0 + simulated.Count(s => s >= found[r].llr)) / (reps + 1)));
            double unitDays = (unit == 1 ? 365.25 : unit == 2 ? 365.25 / 12 : 1) * step;
            string Num(double v) => v.ToString("0.##########", Inv);
            string Recurrence(double pValue) => prospective ? " " + Num(Math.Round(unitDays / pValue, 1)) : string.Empty;
            string LocationId(int r) => regions[r].Length == 1 ? locations[regions[r][0]] : "All";

            string baseName = Path.Combine(Path.GetDirectoryName(results), Path.GetFileNameWithoutExtension(results));
            var col = new List<string> { "CLUSTER LOC_ID START_DATE END_DATE NUMBER_LOC TEST_STAT P_VALUE" + (prospective ? " RECURR_INT" : "") + " OBSERVED EXPECTED ODE LLR" };
            var gis = new List<string> { "LOC_ID CLUSTER P_VALUE" + (prospective ? " RECURR_INT" : "") + " LOC_OBS LOC_EXP" };
            report.Add($"Model: {(model == 2 ? "space-time permutation" : "discrete Poisson")}; analysis: {(temporal ? "purely temporal" : "space-time")}, {(prospective ? "prospective" : "retrospective")}");
            report.Add($"Study period {start:yyyy/M/d} to {end:yyyy/M/d}: {n} time intervals, {L} locations, {C} cases; {reps} Monte Carlo replications");
            for (int k = 0; k < clusters.Count; k++)
            {
                var (r, w, pValue) = clusters[k];
                col.Add(string.Join(" ", k + 1, LocationId(r), starts[w.i1].ToString("yyyy/M/d", Inv), IntervalEnd(w.i2).ToString("yyyy/M/d", Inv), regions[r].Length,
                    Num(w.llr) + " " + Num(pValue) + Recurrence(pValue), w.c, Num(w.e), Num(w.c / w.e), Num(w.llr)));
                foreach (int z in regions[r])
                    gis.Add(string.Join(" ", locations[z], k + 1, Num(pValue) + Recurrence(pValue), Enumerable.Range(w.i1, w.i2 - w.i1 + 1).Sum(i => observed[z, i]),
                        Num(Enumerable.Range(w.i1, w.i2 - w.i1 + 1).Sum(i => expected[z, i]))));
                report.Add($"Cluster {k + 1}: {string.Join(", ", regions[r].Select(z => locations[z]))}, {starts[w.i1]:yyyy/M/d} to {IntervalEnd(w.i2):yyyy/M/d}: observed {w.c}, expected {Num(Math.Round(w.e, 2))}, LLR {Num(Math.Round(w.llr, 3))}, p-value {Num(pValue)}" + (prospective ? $", recurrence interval{Recurrence(pValue)} days" : ""));
            }
            if (clusters.Count == 0) report.Add("No clusters were found.");
            File.WriteAllLines(baseName + ".col.txt", col);
            if (Get("CensusAreasReportedClustersASCII") == "y") File.WriteAllLines(baseName + ".gis.txt", gis);
            File.WriteAllLines(results, report);
            return 0;
        }

        private static int[,] Count(IEnumerable<(int z, int i)> cases, int L, int n)
        {
            var counts = new int[L, n];
            foreach (var (z, i) in cases) counts[z, i]++;
            return counts;
        }

        private static string[] Fields(string line) => line.Split(new[] { '\t', ' ' }, StringSplitOptions.RemoveEmptyEntries);
        private static int Int(string s) => int.TryParse(s, NumberStyles.Integer, Inv, out int v) ? v : 0;
        private static double Dbl(string s) => double.TryParse(s, NumberStyles.Any, Inv, out double v) ? v : 0;
        private static DateTime Date(string s) => DateTime.ParseExact(s.Trim(), "yyyy/M/d", Inv);
    }
}
