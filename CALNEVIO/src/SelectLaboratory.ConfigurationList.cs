using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// The list of laboratory configuration files that SelectLaboratory shows.
    /// </summary>
    internal partial class SelectLaboratory
    {
        /// <summary>
        /// One configuration file of the list. The codes are the parts of the file name: the country
        /// code between "LAB" and the dot, the laboratory code after it.
        /// </summary>
        internal sealed class LaboratoryEntry
        {
            public string FileName { get; set; }
            public string CountryCode { get; set; }
            public string LaboratoryCode { get; set; }
            public string LaboratoryName { get; set; }

            public override string ToString()
            {
                return "     " + CountryCode.PadRight(3) + "\t\t  " + LaboratoryCode.PadRight(3) + "\t" + new string(' ', 10) + LaboratoryName;
            }
        }

        /// <summary>
        /// Files named LAB*.* (any case) whose first line is the configuration header and that hold a
        /// "Laboratory name" line; names with fewer than two characters between "LAB" and the dot
        /// and empty files are left out. Sorted by file name.
        /// </summary>
        internal static List<LaboratoryEntry> ReadLaboratoryList(string configPath)
        {
            var entries = new List<LaboratoryEntry>();
            if (string.IsNullOrEmpty(configPath) || !Directory.Exists(configPath))
            {
                return entries;
            }

            foreach (string file in Directory.GetFiles(configPath).OrderBy(f => Path.GetFileName(f), StringComparer.OrdinalIgnoreCase))
            {
                string fileName = Path.GetFileName(file);
                int dotPosition = fileName.IndexOf('.');
                if (!fileName.StartsWith("LAB", StringComparison.OrdinalIgnoreCase) || dotPosition < 5 || new FileInfo(file).Length == 0)
                {
                    continue;
                }

                string laboratoryName = string.Empty;
                using (var reader = new StreamReader(file))
                {
                    if (reader.ReadLine().NullSafeUpperInvariant().Trim() == "[CALNEVIO CONFIGURATION FILE]")
                    {
                        string line;
                        while ((line = reader.ReadLine()) != null)
                        {
                            if (line.StartsWith("LABORATORY NAME", StringComparison.OrdinalIgnoreCase))
                            {
                                laboratoryName = line.Substring(line.IndexOf('=') + 1).Trim();
                                break;
                            }
                        }
                    }
                }

                if (laboratoryName != string.Empty)
                {
                    entries.Add(new LaboratoryEntry
                    {
                        FileName = fileName,
                        CountryCode = fileName.Substring(3, dotPosition - 3),
                        LaboratoryCode = fileName.Substring(dotPosition + 1),
                        LaboratoryName = laboratoryName
                    });
                }
            }

            return entries;
        }
    }
}
