/*
 * Image formats a chart is saved in.
 */
namespace CALNEVIO
{
    internal enum ChartImageFormat
    {
        Png,
        Jpeg,
        Gif,
        Bmp,
        Emf,
    }
}
