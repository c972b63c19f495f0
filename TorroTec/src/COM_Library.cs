/*
 * Releases a COM object's runtime callable wrapper repeatedly until its reference count reaches
 * zero.
 */
using System;
using System.Runtime.InteropServices;

namespace TorroTec
{
    public static class COM_Library
    {
        #region COM & Excel functions
        public static void ReleaseComObject(Object obj)
        {
            // ReleaseComObject returns the remaining count, so looping drops every reference; null
            // input does nothing.
            while (obj != null && Marshal.ReleaseComObject(obj) > 0)
            {
            }
        }
        #endregion
    }
}
