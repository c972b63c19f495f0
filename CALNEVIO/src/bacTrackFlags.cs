/*
 * Defines the one-character alert flags and returns them in a fixed order.
 */
namespace CALNEVIO
{
    internal class BacTrackFlags
    {
        public static string[] GetBacTrackFlags()
        {
            // Slot 0 is null so the flags start at index 1: index 1 is "~" and index 6 is "!";
            // callers must skip the null.
            string[] strDescriptions = { null, InfrequentOrganism, InfrequentlyTestedAntibiotic, InfrequentResistant, InfrequentSusceptible, OutOfQC_Range, ExpertRuleAlert, };
            return strDescriptions;
        }

        public const string InfrequentOrganism = "~";
        public const string InfrequentlyTestedAntibiotic = "+";
        public const string InfrequentResistant = "*";
        public const string InfrequentSusceptible = "#";
        public const string OutOfQC_Range = "@";
        public const string ExpertRuleAlert = "!";
    }
}
