/*
 * Routines common to the report screens. TextAlignEnum holds the alignment values the laboratory
 * configuration stores for report headings and footers (LEFT 0, CENTER 1, RIGHT 2).
 */
namespace CALNEVIO
{
    internal static class modCommonRoutines
    {
        internal enum TextAlignEnum
        {
            LeftAlign = 0,
            Centered = 1,
            RightAlign = 2
        }
    }
}
