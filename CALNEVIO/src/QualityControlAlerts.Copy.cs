/*
 * Holds the quality-control alert texts and returns them as a list in a fixed order.
 */
using TorroTec;

namespace CALNEVIO
{
    internal class QualityControlAlerts
    {
        /// <summary>
        /// These values are read from Resources once, when the class is first used. Later changes
        /// to what those resource properties return will not show here.
        /// </summary>
        public static string SusceptibleStrainsAreRare { get; private set; } = TorroTec.TorroTec_Resources.Resources.SusceptibleStrainsRare;
        public static string ResistantStrainsAreRare { get; private set; } = TorroTec.TorroTec_Resources.Resources.ResistantStrainsAreRare;
        public static string TheResistancePatternIsRare { get; private set; } = TorroTec.TorroTec_Resources.Resources.TheResistancePatternIsRare;
        public static string DiskDiffusionIsNotRecommended { get; private set; } = TorroTec.TorroTec_Resources.Resources.DiskDiffusionIsNotRecommendedForThisOrganismAndAntibiotic;
        public static string OtherProblem { get; private set; } = TorroTec.TorroTec_Resources.Resources.OtherProblem;

        public static string[] GetQualityControlAlerts()
        {
            // Index 0 is the susceptible-rare alert and index 4 is OtherProblem.
            return new string[] { SusceptibleStrainsAreRare, ResistantStrainsAreRare, TheResistancePatternIsRare, DiskDiffusionIsNotRecommended, OtherProblem };
        }

    }
}
