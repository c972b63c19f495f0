/*
 * Builds a lookup from export column name to every field map exported under that name. It does
 * this by reading each public static property declared directly on the given type through
 * reflection.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace CALNEVIO
{
    public abstract class ExportDataFieldsBase
    {
        protected static Dictionary<string, List<ExportDataFieldMap>> GenerateAllFieldsDictionary(Type dataFieldsType)
        {
            Dictionary<string, List<ExportDataFieldMap>> allFields = new Dictionary<string, List<ExportDataFieldMap>>();

            Type propertyType = typeof(ExportDataFieldMap);
            foreach (PropertyInfo pi in dataFieldsType.GetProperties(BindingFlags.Public | BindingFlags.Static | BindingFlags.DeclaredOnly))
            {
                // For a static property, GetValue ignores the target argument.
                ExportDataFieldMap dataFieldMap = (ExportDataFieldMap)pi.GetValue(propertyType);
                // Several fields may share one Export_Name. They are appended in the order
                // GetProperties returns them, which reflection does not guarantee.
                if (allFields.ContainsKey(dataFieldMap.Export_Name))
                {
                    allFields[dataFieldMap.Export_Name].Add(dataFieldMap);
                }
                else
                {
                    allFields.Add(dataFieldMap.Export_Name, new List<ExportDataFieldMap>() { dataFieldMap });
                }
            }

            return allFields;
        }
    }
}
