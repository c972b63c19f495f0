/*
 * How much of the data entry screen is kept when it is made ready for the next isolate.
 */
namespace CALNEVIO
{
    public enum DataEntryInitMode
    {
        NotInitialized,
        None,
        ClearAll,
        ContinuePatient,
        ContinueSpecimen,
        ContinueLocation,
        Editing,
    }
}
