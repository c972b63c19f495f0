/*
 * The dependency plan of a process report: one entry per macro of the report's scope, in order,
 * with the indices of the entries it must wait for. A macro names its prerequisites with
 * "Depends upon = <macro path>" lines (relative to the macro's folder); cluster-alert macros also
 * wait for the previous cluster-alert macro, because each starts from the cluster count of the one
 * before. A prerequisite outside the scope, on itself or in a cycle is an error.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace CALNEVIO
{
    internal sealed class MacroReportPlan
    {
        internal sealed class Entry
        {
            internal string Path { get; }
            internal List<int> Prerequisites { get; } = new List<int>();
            internal Entry(string path) { Path = path; }
        }

        internal List<Entry> Entries { get; } = new List<Entry>();

        internal MacroReportPlan(IEnumerable<string> macros, IEnumerable<int> clusterStudies)
        {
            foreach (string macro in macros) Entries.Add(new Entry(macro));
            for (int index = 0; index < Entries.Count; index++)
            {
                string folder = System.IO.Path.GetDirectoryName(Entries[index].Path);
                foreach (string line in File.ReadLines(Entries[index].Path))
                {
                    string dependency = null;
                    if (!TryDirective(line, "Depends upon", ref dependency)) continue;
                    string path = System.IO.Path.GetFullPath(System.IO.Path.Combine(folder, UnquotePath(dependency)));
                    int prerequisite = Entries.FindIndex(entry => string.Equals(entry.Path, path, StringComparison.OrdinalIgnoreCase));
                    if (prerequisite < 0 || prerequisite == index) throw new InvalidDataException("A macro may depend only upon another macro of the same report: " + dependency);
                    if (!Entries[index].Prerequisites.Contains(prerequisite)) Entries[index].Prerequisites.Add(prerequisite);
                }
            }
            int previousCluster = -1;
            foreach (int cluster in (clusterStudies ?? Enumerable.Empty<int>()).OrderBy(value => value))
            {
                if (previousCluster >= 0 && !Entries[cluster].Prerequisites.Contains(previousCluster)) Entries[cluster].Prerequisites.Add(previousCluster);
                previousCluster = cluster;
            }
            var state = new int[Entries.Count];
            for (int index = 0; index < Entries.Count; index++) CheckCycle(index, state);
        }

        void CheckCycle(int index, int[] state)
        {
            if (state[index] == 2) return;
            if (state[index] == 1) throw new InvalidDataException("The macros of the report depend upon each other in a cycle.");
            state[index] = 1;
            foreach (int prerequisite in Entries[index].Prerequisites) CheckCycle(prerequisite, state);
            state[index] = 2;
        }

        /// <summary>
        /// True when the line is the directive "name = value" (name compared case-insensitively);
        /// value then holds the trimmed text after the first '='.
        /// </summary>
        internal static bool TryDirective(string line, string name, ref string value)
        {
            if (line == null) return false;
            int equals = line.IndexOf('=');
            if (equals < 0 || !string.Equals(line.Substring(0, equals).Trim(), name, StringComparison.OrdinalIgnoreCase)) return false;
            value = line.Substring(equals + 1).Trim();
            return true;
        }

        internal static string UnquotePath(string path)
        {
            string trimmed = (path ?? string.Empty).Trim();
            return trimmed.Length >= 2 && trimmed[0] == '"' && trimmed[trimmed.Length - 1] == '"' ? trimmed.Substring(1, trimmed.Length - 2) : trimmed;
        }
    }
}
