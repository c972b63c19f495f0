/*
 * Module-level state of the analysis routines that rests on TorroTec's DataField and on the
 * laboratory: the fields of the output and temporary tables, and the laboratory's BacTrack file.
 */
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal static DataField[] m1_OutputFileFields;
        internal static DataField[] m_MainTempFileFields;

        /// <summary>
        /// The laboratory's BacTrack database in the program folder: "BacTrack." and the
        /// laboratory code.
        /// </summary>
        internal static string BacTrackFileName => "BacTrack." + Globals.Laboratory.LaboratoryCode;
    }
}
