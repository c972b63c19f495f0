using System;
using System.Data;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Members of ImportRoutines that only the VB module modImportRoutines held (its events and
    /// helpers), brought into the C# class its callers use.
    /// </summary>
    static partial class ImportRoutines
    {
        // Events of a conversion; the main window shows them in its progress and sample windows.
        public static event ConversionShowWaitCursorEventHandler ConversionShowWaitCursor;
        public static event ConversionInitialIsolateDisplayEventHandler ConversionInitialIsolateDisplay;
        public static event ConversionMessageEventHandler ConversionMessage;
        public static event ConversionProgressUpdateEventHandler ConversionProgressUpdate;
        public static event ConversionRowCountUpdateEventHandler ConversionRowCountUpdate;
        public static event NewCodeEventHandler NewCode;
        public static event ShowConversionProgressFormEventEventHandler ShowConversionProgressFormEvent;

        /// <summary>Adds one to the counter and returns the new value (VB's inline ++i).</summary>
        private static int PlusPlus(ref int counter)
        {
            return ++counter;
        }
    }
}
