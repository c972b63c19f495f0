using System.Drawing;

namespace TorroTec.Utility
{
	/// <summary>
	/// Twip/pixel conversions for screens laid out in the old twip units (1440 twips per inch), at the
	/// resolution of the given graphics surface.
	/// </summary>
	public static class Utils
	{
		private const float TwipsPerInch = 1440f;

		public static float ConvertPixelsToXTwips(Graphics graphics, int pixels) => pixels * TwipsPerInch / graphics.DpiX;

		public static float ConvertPixelsToYTwips(Graphics graphics, int pixels) => pixels * TwipsPerInch / graphics.DpiY;

		public static int ConvertTwipsToXPixels(Graphics graphics, float twips) => (int)(twips * graphics.DpiX / TwipsPerInch);

		public static int ConvertTwipsToYPixels(Graphics graphics, float twips) => (int)(twips * graphics.DpiY / TwipsPerInch);
	}
}
