/*
 * Gives three antibiotic test methods a long display text and a short text, and lists each kind in
 * the same order.
 */
namespace CALNEVIO
{
    internal class TestMethodText
    {
        public class TestMethodCodePair
        {
            public TestMethodCodePair(string longText, string shortText_)
            {
                LongText = longText;
                ShortText = shortText_;
            }

            public string LongText { get; private set; }
            public string ShortText { get; private set; }
        }

        /// <summary>
        /// An expression-bodied property builds a new pair on every read, so two reads never return
        /// the same object.
        /// </summary>
        public static TestMethodCodePair Disk => new TestMethodCodePair("Disk diffusion", "Disk");
        public static TestMethodCodePair MIC => new TestMethodCodePair("MIC", "MIC");
        public static TestMethodCodePair Etest => new TestMethodCodePair("Etest", "Etest");

        /// <summary>
        /// The order is Disk, MIC, Etest, the same as GetShortTestMethodTexts. The same index in
        /// both arrays refers to the same method.
        /// </summary>
        public static string[] GetLongTestMethodTexts()
        {
            return new string[] { Disk.LongText, MIC.LongText, Etest.LongText };
        }

        public static string[] GetShortTestMethodTexts()
        {
            return new string[] { Disk.ShortText, MIC.ShortText, Etest.ShortText };
        }
    }
}
