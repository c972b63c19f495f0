/*
 * What a resistance profile analysis produces.
 */
namespace CALNEVIO
{
    public enum ResistanceProfileAnalysisOptions
    {
        Listing,
        Summary,
        ListingAndSummary,
    }
}
