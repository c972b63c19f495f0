using System;
using System.Data.SQLite;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modSatScanRoutines
    {
        private static DateTime s_saTScanSimulationStartDate;
        // s_metaLocations is declared in modSatScanRoutines.3.cs, SaTScanBatch32Exe and SaTScanBatch64Exe in modSatScanRoutines.2.cs;
        // SaTScanBlank, SaTScanSpaceReplacement and SaTScanSusceptibleValue in modSaTScanRoutines.3.2.cs
        public const char SaTScanFieldSeparator = ':';
    }
}
