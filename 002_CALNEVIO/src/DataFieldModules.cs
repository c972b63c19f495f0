/*
 * Modules of the data field list (the MODULE column of FIELDLST.txt): the fields a laboratory of
 * each kind gets.
 */
namespace CALNEVIO
{
    internal static class DataFieldModules
    {
        public static string Standard { get; private set; } = "CALNEVIO";
        public static string AMRIS { get; private set; } = "AMRIS";
        public static string CaldaTix { get; private set; } = "CALDATIX";
        public static string CALNEVIO_Elretia { get; private set; } = "CALNEVIO-Elretia";
        public static string CYRETIX { get; private set; } = "CYRETIX";
        public static string EARS_Net_CAESAR { get; private set; } = "ECDC TESSy AMR";
        public static string QUARIVAN_HealthyAnimals { get; private set; } = "QUARIVAN-HEALTHY-ANIMALS";
        public static string QUARIVAN_DiseasedAnimals { get; private set; } = "QUARIVAN-DISEASED-ANIMALS";
        public static string QUARIVAN_DiseasedAquaticAnimals { get; private set; } = "QUARIVAN-DISEASED-AQUATIC-ANIMALS";
        public static string QUARIVAN_PrilaLia { get; private set; } = "QUARIVAN-PRILALIA";
        public static string WHO_BloodCulture { get; private set; } = "WHO-BLOOD-CULTURE";
        public static string WHO_GLASS_ESBL_TriCycle { get; private set; } = "WHO-GLASS-ESBL-TRICYCLE";
    }
}
