// Stand-in for SaTScan's batch program (an outside program that is not here): reads the parameter file named
// first on the command line and writes the results file it names, reporting that no cluster was found. No
// cluster file (.col.txt) is written, which CALNEVIO reads as "no clusters".
using System;
using System.IO;
using System.Linq;

namespace SaTScanBatch
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length == 0 || !File.Exists(args[0].Trim('"')))
            {
                Console.Error.WriteLine("SaTScan stand-in: the parameter file was not found.");
                return 1;
            }
            string resultsLine = File.ReadLines(args[0].Trim('"')).FirstOrDefault(line => line.StartsWith("ResultsFile=", StringComparison.OrdinalIgnoreCase));
            if (string.IsNullOrWhiteSpace(resultsLine) || resultsLine.Length == "ResultsFile=".Length)
            {
                Console.Error.WriteLine("SaTScan stand-in: the parameter file names no results file.");
                return 1;
            }
            File.WriteAllText(resultsLine.Substring("ResultsFile=".Length), "SaTScan stand-in: no cluster detection was run; no clusters were found." + Environment.NewLine);
            return 0;
        }
    }
}
