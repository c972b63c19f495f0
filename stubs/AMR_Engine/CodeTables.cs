// Stand-in for the product maker's AMR interpretation engine (not to be had): reads its code tables.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;

namespace AMR_Engine
{
    /// <summary>
    /// The engine's tables are tab-delimited text files in AMR_Engine/ beside the program, with a
    /// header of property names. Columns without a property are ignored; a blank cell keeps the default.
    /// </summary>
    internal static class CodeTables
    {
        internal static string PathOf(string fileName) =>
            Path.Combine(Path.GetDirectoryName(typeof(CodeTables).Assembly.Location) ?? string.Empty, "AMR_Engine", fileName);

        internal static List<T> Load<T>(string file, bool throwOnError = true) where T : class
        {
            var items = new List<T>();
            if (string.IsNullOrEmpty(file) || !File.Exists(file)) return items;

            var lines = File.ReadAllLines(file);
            if (lines.Length == 0) return items;
            var columns = lines[0].Split('\t')
                .Select(name => typeof(T).GetProperty(name.Trim(), BindingFlags.Public | BindingFlags.Instance))
                .Select(p => p?.GetSetMethod(true) == null ? null : p)
                .ToArray();

            foreach (var line in lines.Skip(1).Where(l => l.Trim().Length > 0))
            {
                try
                {
                    var item = (T)Activator.CreateInstance(typeof(T), true);
                    var cells = line.Split('\t');
                    for (int i = 0; i < columns.Length && i < cells.Length; i++)
                    {
                        var cell = cells[i].Trim();
                        if (columns[i] != null && cell.Length > 0) columns[i].SetValue(item, Parse(cell, columns[i].PropertyType));
                    }
                    items.Add(item);
                }
                catch (Exception) when (!throwOnError)
                {
                    // a row that does not parse is left out
                }
            }
            return items;
        }

        private static object Parse(string cell, Type type)
        {
            if (type == typeof(string)) return cell;
            if (type == typeof(bool)) return new[] { "X", "Y", "1", "TRUE", "YES" }.Contains(cell.ToUpperInvariant());
            if (type == typeof(DateTime)) return DateTime.Parse(cell, CultureInfo.InvariantCulture);
            var underlying = Nullable.GetUnderlyingType(type) ?? type;
            return Convert.ChangeType(cell, underlying, CultureInfo.InvariantCulture);
        }
    }
}
