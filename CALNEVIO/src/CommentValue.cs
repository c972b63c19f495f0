namespace CALNEVIO
{
    /// <summary>
    /// BacTrack comments of data entry, stored per antibiotic in Globals.s_bactrackComment; the numbers index
    /// BacTrackFlags.GetBacTrackFlags() (0 = no comment, shown as nothing).
    /// </summary>
    internal enum CommentValue
    {
        BacTrack_No_bacTrack_comment = 0,
        BacTrack_No_bacTrack_comment_for_this_organism = 1,
        BacTrack_Isolate_not_among_those_who_had_antibiotic_tested = 2,
        BacTrack_Resistance_expected__However_tell_us_about_this_due_to_its_possible_public_health_importance = 3,
        BacTrack_Susceptibility_not_expected__However_tell_us_about_this_due_to_its_possible_epidemiological_importance = 4,
        BacTrack_Possible_QC_failure = 5
    }
}
