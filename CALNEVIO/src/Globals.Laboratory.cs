/*
 * The laboratory whose configuration is loaded.
 */
namespace CALNEVIO
{
    internal static partial class Globals
    {
        public static LaboratoryInfo Laboratory = new LaboratoryInfo();
    }
}
