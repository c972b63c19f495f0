/*
 * Where an analysis sends its results.
 */
namespace CALNEVIO
{
    internal enum OutputModes
    {
        NotSet,
        Screen,
        File,
    }
}
