/*
 * Defines the one-character symbols used to flag unusual results and returns them in a fixed list.
 */
namespace CALNEVIO
{
    internal class BacTrackFlags
    {
        public const string InfrequentOrganism = "~";
        public const string InfrequentlyTestedAntibiotic = "+";
        public const string InfrequentResistant = "*";
        public const string InfrequentSusceptible = "#";
        public const string OutOfQC_Range = "@";
        public const string ExpertRuleAlert = "!";

        /// <summary>
        /// With the null entry at index 0, the flags sit at indexes 1 through 6, with
        /// InfrequentOrganism at 1 and ExpertRuleAlert at 6.
        /// </summary>
        public static string[] GetBacTrackFlags()
        {
            // N.B. Add a void item to the start of its
            return new string[] { null, InfrequentOrganism, InfrequentlyTestedAntibiotic, InfrequentResistant, InfrequentSusceptible, OutOfQC_Range, ExpertRuleAlert };
        }
    }
}
