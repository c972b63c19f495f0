/*
 * Holds the header names that SpecimenTranslation looks up in the specimen file's header map to
 * find each row's number and flag columns. Each value must match the file's header text exactly,
 * because the default Dictionary lookup is case-sensitive.
 */
namespace TorroTec
{
    public class SpecimenColumns
    {
        public static string NUMERIC { get; private set; } = "NUMERIC";
        public static string PRIMARY { get; private set; } = "PRIMARY";
        public static string HUMAN { get; private set; } = "HUMAN";
        public static string ANIMAL { get; private set; } = "ANIMAL";
        public static string FOOD { get; private set; } = "FOOD";
        public static string FEED { get; private set; } = "FEED";
        public static string PLANT { get; private set; } = "PLANT";
        public static string ENVIRO { get; private set; } = "ENVIRO";
        public static string SHORTLIST { get; private set; } = "SHORTLIST";
        public static string GLASS { get; private set; } = "GLASS";
    }
}
