/*
 * A ward that was renamed: from its effective date on, cluster detection counts isolates of the old
 * code under the new one. The renamed-units file has one ward a line: old code, new code and the
 * effective date, separated by commas; lines whose date does not read as a date (such as a heading)
 * are skipped.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace CALNEVIO
{
    internal class ClusterRenamedUnit
    {
        public ClusterRenamedUnit(string newCode, DateTime effectiveDate)
        {
            NewCode = newCode;
            EffectiveDate = effectiveDate;
        }

        public string NewCode { get; private set; }
        public DateTime EffectiveDate { get; private set; }

        /// <summary>
        /// The renamed wards by old code; a code listed twice keeps its last line.
        /// </summary>
        public static Dictionary<string, ClusterRenamedUnit> ReadRenamedUnitsFile(string fileName)
        {
            var renamedUnits = new Dictionary<string, ClusterRenamedUnit>();
            foreach (string line in File.ReadAllLines(fileName))
            {
                string[] parts = line.Split(',');
                if (parts.Length < 3)
                    continue;
                string oldCode = parts[0].Trim().Trim('"');
                string newCode = parts[1].Trim().Trim('"');
                if (oldCode.Length == 0 || !DateTime.TryParse(parts[2].Trim().Trim('"'), CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime effectiveDate))
                    continue;
                renamedUnits[oldCode] = new ClusterRenamedUnit(newCode, effectiveDate.Date);
            }
            return renamedUnits;
        }
    }
}
