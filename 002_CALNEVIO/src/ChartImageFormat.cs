/*
 * Image formats a chart is saved in.
 */
namespace CALNEVIO
{
    public enum ChartImageFormat
    {
        Png,
        Jpeg,
        Gif,
        Bmp,
        Emf,
    }
}
