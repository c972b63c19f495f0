/*
 * Names the expert rule sets by their fixed identifier strings. Every identifier matches its
 * property name except SocieteFrancaiseDeMicrobiologie, whose value is the short form "SFM".
 */
namespace CALNEVIO
{
    internal class ExpertRuleSets
    {
        public static string CALNEVIO { get; private set; } = "CALNEVIO";
        public static string KRC { get; private set; } = "KRC";
        public static string Japan { get; private set; } = "Japan";
        public static string Elretia { get; private set; } = "Elretia";
        public static string EARSS { get; private set; } = "EARSS";
        public static string SocieteFrancaiseDeMicrobiologie { get; private set; } = "SFM";
        public static string EGASP { get; private set; } = "EGASP";
    }
}
