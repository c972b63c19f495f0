/*
 * Gives the test method labels as long and short text pairs, with fixed English literals rather
 * than translated resources, and lists each form in one shared order.
 */
using static TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    internal class TestMethodText
    {
        public class TestMethodCodePair
        {
            public TestMethodCodePair(string longText, string shortText_) { LongText = longText; ShortText = shortText_; }
            public string LongText { get; private set; }
            public string ShortText { get; private set; }
        }

        /// <summary>
        /// Each read builds a new pair, so two reads are never the same object and must be compared
        /// by text.
        /// </summary>
        public static TestMethodCodePair Disk { get => new TestMethodCodePair("Disk diffusion", "Disk"); }
        public static TestMethodCodePair MIC { get => new TestMethodCodePair("MIC", "MIC"); }
        public static TestMethodCodePair Etest { get => new TestMethodCodePair("Etest", "Etest"); }

        public static string[] GetLongTestMethodTexts()
        {
            string[] strMethods = { Disk.LongText, MIC.LongText, Etest.LongText };
            return strMethods;
        }

        /// <summary>
        /// Same order as the long list, so index i names the same method in both; index 1 is "MIC"
        /// in each.
        /// </summary>
        public static string[] GetShortTestMethodTexts()
        {
            string[] strMethods = { Disk.ShortText, MIC.ShortText, Etest.ShortText };
            return strMethods;
        }
    }
}
