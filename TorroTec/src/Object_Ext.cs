/*
 * Extension methods on any object that forward to the DatabaseHelper conversion of the same name,
 * passing the value and any default on unchanged.
 */
using System;

namespace TorroTec
{
    /// <summary>
    /// The DatabaseHelper null-safe conversions, callable on the value itself (e.g. reader["X"].NullSafeString()).
    /// </summary>
    public static class Object_Ext
    {
        public static string NullSafeString(this Object value) => DatabaseHelper.NullSafeString(value);

        /// <summary>
        /// The default here is -1, while NullSafeLong below defaults to 0. Each default is only
        /// handed on to DatabaseHelper.
        /// </summary>
        public static int NullSafeInt(this Object value, int defaultIntValue = -1) => DatabaseHelper.NullSafeInt(value, defaultIntValue);

        public static DateTime NullSafeDate(this Object value) => DatabaseHelper.NullSafeDate(value);

        public static DateTime NullSafeSQLiteDate(this Object value) => DatabaseHelper.NullSafeSQLiteDate(value);

        public static bool NullSafeBool(this Object value) => DatabaseHelper.NullSafeBool(value);

        public static double NullSafeDouble(this Object value) => DatabaseHelper.NullSafeDouble(value);

        public static long NullSafeLong(this Object value, long defaultLongValue = 0) => DatabaseHelper.NullSafeLong(value, defaultLongValue);

        public static decimal NullSafeDecimal(this Object value) => DatabaseHelper.NullSafeDecimal(value);
    }
}
