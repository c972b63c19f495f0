/*
 * Timing and counter records of report runs, written to the trace listeners.
 */
using System;
using System.Diagnostics;

namespace CALNEVIO
{
    internal static class ReportPerformance
    {
        /// <summary>
        /// Timing starts as the object is built, and disposing it (for example at the end of a
        /// using block) writes the elapsed milliseconds as one counter under the same name.
        /// </summary>
        internal static IDisposable Measure(string name) { return new Measurement(name); }

        internal static void RecordCounters(string name, params long[] counters)
        {
            // The counters are joined with commas, so name "x" with 3 and 40 writes "performance
            // x: 3, 40".
            Trace.WriteLine("performance " + name + ": " + string.Join(", ", counters));
        }

        sealed class Measurement : IDisposable
        {
            readonly string name;
            readonly Stopwatch watch = Stopwatch.StartNew();
            internal Measurement(string name) { this.name = name; }
            public void Dispose() { RecordCounters(name, watch.ElapsedMilliseconds); }
        }
    }
}
