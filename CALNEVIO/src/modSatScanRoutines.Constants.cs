/*
 * Shared SaTScan values: a blank marker, a colon field separator, a space-replacement token, a
 * localized susceptible label and a simulation start date field.
 */
using System;
using System.Data.SQLite;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modSatScanRoutines
    {
        private static DateTime s_saTScanSimulationStartDate;
        // s_metaLocations is declared in modSatScanRoutines.SignalConsolidation.cs, SaTScanBatch32Exe and SaTScanBatch64Exe in modSatScanRoutines.Results.cs

        public const string SaTScanBlank = "(blank)";
        public const char SaTScanFieldSeparator = ':';
        public const string SaTScanSpaceReplacement = "^$^";
        /// <summary>
        /// A property rather than a const, because it formats resource text, wrapping it in
        /// parentheses on each read.
        /// </summary>
        public static string SaTScanSusceptibleValue => string.Format("({0})", Resources.Susceptible);
    }
}
