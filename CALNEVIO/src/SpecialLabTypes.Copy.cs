/*
 * Lists the special laboratory identifiers as fixed strings.
 */
namespace CALNEVIO
{
    public class SpecialLabTypes
    {
        public static string Copy { get; private set; } = "COPY";
        public static string LabFromData { get; private set; } = "LABFROMDATA";
        public static string EarssLab { get; private set; } = "EARSSLAB";

        public static string EARS_Net_CAESAR_Lab { get; private set; } = "EARS-NET-CAESAR-LAB";

        public static string EARSVet { get; private set; } = "EARS-VET";
        public static string ElretiaLab { get; private set; } = "ELRETIALAB";
        public static string EucastLab { get; private set; } = "EUCASTLAB";

        /// <summary>
        /// Some property names differ from their stored values. For example, GLASS_AMR holds
        /// "GLASSLAB" and GLASS_Fungi holds "WHO-BLOOD-CULTURE-LAB". Data must be matched against
        /// the values, not the names.
        /// </summary>
        public static string GLASS_AMR { get; private set; } = "GLASSLAB";

        public static string GLASS_Fungi { get; private set; } = "WHO-BLOOD-CULTURE-LAB";
        public static string GLASS_EGASP { get; private set; } = "WHO-EGASP";

        public static string CaldaTixLab { get; private set; } = "CALDATIX-LAB";
        public static string QUARIVAN { get; private set; } = "QUARIVAN-LAB";
        /// <summary>
        /// TelviRen and QUARIVAN are separate identifiers, even though TelviRen's value starts with
        /// QUARIVAN's prefix.
        /// </summary>
        public static string TelviRen { get; private set; } = "QUARIVAN-PRILALIA-LAB";

        public static string CYRETIX { get; private set; } = "CYRETIX";

        public static string WHO_GLASS_ESBL_TriCycle { get; private set; } = "WHO-GLASS-ESBL-TRICYCLE";

        public static string AMRIS { get; private set; } = "AMRIS";

    }
}
