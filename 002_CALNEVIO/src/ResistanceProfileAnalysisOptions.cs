/*
 * What a resistance profile analysis produces.
 */
namespace CALNEVIO
{
    internal enum ResistanceProfileAnalysisOptions
    {
        Listing,
        Summary,
        ListingAndSummary,
    }
}
