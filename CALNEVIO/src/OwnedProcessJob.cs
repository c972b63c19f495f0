/*
 * Stand-in for a Windows job object (not to be had under Mono): it keeps the worker processes
 * assigned to it and ends those still running when terminated, so no worker outlives the run.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace CALNEVIO
{
    internal sealed class OwnedProcessJob : IDisposable
    {
        readonly List<Process> processes = new List<Process>();

        internal void Assign(Process process) { processes.Add(process); }

        internal void Terminate()
        {
            foreach (Process process in processes)
            {
                try { if (!process.HasExited) { process.Kill(); process.WaitForExit(); } }
                catch (InvalidOperationException) { }
            }
        }

        internal void RecordMetrics(int peakWorkers) { ReportPerformance.RecordCounters("macro-job", peakWorkers, processes.Count); }

        public void Dispose() { processes.Clear(); }
    }
}
