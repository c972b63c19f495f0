/*
 * Holds guideline codes as static string properties: CLSI and EUCAST come from the AMR_Engine
 * guideline names, and the other three are literal text.
 */
namespace BacLink
{
    public class BacLinkGuidelineCodes
    {
        public BacLinkGuidelineCodes()
        {
        }

        public static string CLSI { get; private set; } = AMR_Engine.Antibiotic.GuidelineNames.CLSI;
        public static string EUCAST { get; private set; } = AMR_Engine.Antibiotic.GuidelineNames.EUCAST;
        public static string CA_SFM { get; private set; } = "CA-SFM";
        public static string Other { get; private set; } = "OTHER";
        public static string Multiple { get; private set; } = "MULTIPLE";
    }
}
