/*
 * The Open XML image part type for a picture file, from its extension.
 */
using System.IO;
using DocumentFormat.OpenXml.Packaging;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        /// <summary>
        /// An unknown extension is taken as PNG, the format the report graphs are saved in.
        /// </summary>
        protected internal static PartTypeInfo GetImagePartType(string imagePath)
        {
            switch (Path.GetExtension(imagePath).ToLowerInvariant())
            {
                case ".jpg":
                case ".jpeg":
                    return ImagePartType.Jpeg;
                case ".gif":
                    return ImagePartType.Gif;
                case ".bmp":
                    return ImagePartType.Bmp;
                case ".emf":
                    return ImagePartType.Emf;
                case ".wmf":
                    return ImagePartType.Wmf;
                case ".tif":
                case ".tiff":
                    return ImagePartType.Tiff;
                default:
                    return ImagePartType.Png;
            }
        }
    }
}
