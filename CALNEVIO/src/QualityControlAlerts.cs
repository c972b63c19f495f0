/*
 * Supplies the quality control alert texts, each read once from the translated resources, and
 * returns them as an array in a fixed order.
 */
using static TorroTec.TorroTec_Resources.Resources;


namespace CALNEVIO
{
    internal class QualityControlAlerts
    {
        public static string[] GetQualityControlAlerts()
        {
            // Five texts at indexes 0 to 4, with no empty leading slot.
            string[] strDescriptions = { SusceptibleStrainsAreRare, ResistantStrainsAreRare, TheResistancePatternIsRare, DiskDiffusionIsNotRecommended, OtherProblem, };
            return strDescriptions;
        }

        /// <summary>
        /// Initialisers run once, when the type is first used, so these keep the culture in effect
        /// then; changing the UI culture later does not update them.
        /// </summary>
        public static string SusceptibleStrainsAreRare { get; private set; } = TorroTec.TorroTec_Resources.Resources.SusceptibleStrainsRare;
        public static string ResistantStrainsAreRare { get; private set; } = TorroTec.TorroTec_Resources.Resources.ResistantStrainsAreRare;
        public static string TheResistancePatternIsRare { get; private set; } = TorroTec.TorroTec_Resources.Resources.TheResistancePatternIsRare;
        public static string DiskDiffusionIsNotRecommended { get; private set; } = TorroTec.TorroTec_Resources.Resources.DiskDiffusionIsNotRecommendedForThisOrganismAndAntibiotic;
        public static string OtherProblem { get; private set; } = TorroTec.TorroTec_Resources.Resources.OtherProblem;

    }
}
