using System;
using System.Linq;
using System.Reflection;

namespace TorroTec
{
    /// <summary>
    /// Provides environment and system information as sanitized, easily-accessible strings.
    /// </summary>
    public static class SystemInfo
    {
        /// <summary>
        /// Returns the version number for the current software build.
        /// </summary>
        /// <returns>Returns the version number for the current software build with everything beyond the initial 3 octets removed.</returns>
        public static string GetShortBuildNumber() => string.Join(".", GetFullBuildNumber().Split('.').Take(3));

        /// <summary>
        /// Returns the full version and revision number for the current software build.
        /// </summary>
        /// <returns>Returns the version number for the current software build.</returns>
        public static string GetFullBuildNumber() => Assembly.GetEntryAssembly().GetName().Version.ToString();

        /// <summary>
        /// Returns the the type of system architecture the software is running on.
        /// </summary>
        /// <returns>Returns "64" if the currently running process is 64-bit, "32" otherwise.</returns>
        public static string GetSystemArchitecture() => Environment.Is64BitProcess ? "64" : "32";
    }
}
