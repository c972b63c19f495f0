/*
 * A SaTScan meta location: its name and the locations it groups (the VB twin is MetaLocation).
 */
namespace CALNEVIO
{
    internal struct MetaLocationType
    {
        public string MetaLocation;

        /// <summary>
        /// Null until assigned.
        /// </summary>
        public string[] MetaLocationComponents;
    }
}
