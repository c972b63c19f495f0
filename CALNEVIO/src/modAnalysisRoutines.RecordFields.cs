/*
 * Reading one lab field of the record the analysis is looking at, whatever the kind of data file.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// The text of a lab field of the current record, from the reader (Access and SQLite files) or
        /// from recordValues (dBASE files); empty when the field is not in the laboratory's set-up or
        /// the record has no value for it.
        /// </summary>
        private static string GetDataFieldText(int theFieldNumber, IDataReader reader, Dictionary<string, object> recordValues = null)
        {
            if (theFieldNumber <= 0) return string.Empty;
            string fieldName = m1_AnalysisLabDataFields[theFieldNumber].dbName;
            object value = null;
            if (recordValues != null)
            {
                recordValues.TryGetValue(fieldName, out value);
            }
            else if (reader != null)
            {
                for (int i = 0; i < reader.FieldCount; i++)
                {
                    if (string.Equals(reader.GetName(i), fieldName, StringComparison.OrdinalIgnoreCase))
                    {
                        value = reader.GetValue(i);
                        break;
                    }
                }
            }
            return value == null || value is DBNull ? string.Empty : Convert.ToString(value, CultureInfo.InvariantCulture);
        }
    }
}
