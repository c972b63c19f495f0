/*
 * Timing and counters of report and macro runs, written to the trace listeners.
 */
using System;
using System.Diagnostics;

namespace CALNEVIO
{
    internal static class ReportPerformance
    {
        /// <summary>
        /// Starts timing; disposing the result writes the elapsed time under the given name.
        /// </summary>
        public static IDisposable Measure(string name)
        {
            return new Measurement(name);
        }

        public static void RecordCounters(string name, params int[] counters)
        {
            Trace.WriteLine(string.Format("{0}: {1}", name, string.Join(", ", counters)));
        }

        private sealed class Measurement : IDisposable
        {
            private readonly string _name;
            private readonly Stopwatch _watch = Stopwatch.StartNew();

            public Measurement(string name)
            {
                _name = name;
            }

            public void Dispose()
            {
                _watch.Stop();
                Trace.WriteLine(string.Format("{0}: {1} ms", _name, _watch.ElapsedMilliseconds));
            }
        }
    }
}
