/*
 * Where an analysis sends its results.
 */
namespace CALNEVIO
{
    public enum OutputModes
    {
        NotSet,
        Screen,
        File,
    }
}
