/*
 * Which isolate alerts an analysis shows.
 */
namespace CALNEVIO
{
    /// <summary>
    /// In a default value every flag is false, and ExpertRuleSet and the BacTrack array are null.
    /// Copying the struct shares that array with the source rather than duplicating it.
    /// </summary>
    internal struct AnalysisAlerts
    {
        public bool ShowMicrobiologicalAlerts;
        public bool ShowLowFrequencyAlerts;
        public bool ShowInvalidData;
        public bool HighPriority;
        public bool MediumPriority;
        public bool LowPriority;
        public bool QualityControl;
        public bool ImportantSpecies;
        public bool ImportantResistance;
        public bool SaveIsolate;
        public bool SendToReferenceLaboratory;
        public bool InfectionControl;
        public bool TherapyComment;
        public bool OtherAlert;
        public bool UseIntrinsicResistanceRules;
        public string ExpertRuleSet;

        /// <summary>
        /// BacTrack percentages below which a result is uncommon.
        /// </summary>
        public int[] BacTrackUncommonPerct;
    }
}
