using System.Collections.Generic;

namespace TorroTec
{
	/// <summary>
	/// Age group codes of the analyses (years): "lower&lt;upper" with two-digit bounds, open-ended at
	/// both ends. SortMap gives each code its place from youngest to oldest.
	/// </summary>
	public static class AgeGroups
	{
		public const string LessThanOne = "<1";
		public const string _01_04 = "01<04";
		public const string _05_14 = "05<14";
		public const string _15_24 = "15<24";
		public const string _25_34 = "25<34";
		public const string _35_44 = "35<44";
		public const string _45_54 = "45<54";
		public const string _55_64 = "55<64";
		public const string _65_74 = "65<74";
		public const string _75_84 = "75<84";
		public const string EightyFiveAndOlder = "85<";

		public static Dictionary<string, int> SortMap { get; private set; } = new Dictionary<string, int>()
		{
			{ LessThanOne, 1 }, { _01_04, 2 }, { _05_14, 3 }, { _15_24, 4 }, { _25_34, 5 }, { _35_44, 6 },
			{ _45_54, 7 }, { _55_64, 8 }, { _65_74, 9 }, { _75_84, 10 }, { EightyFiveAndOlder, 11 }
		};

		/// <summary>
		/// The place of an age group code; codes that are no age group sort first (0).
		/// </summary>
		public static int SortOrder(string ageGroup)
		{
			return ageGroup != null && SortMap.TryGetValue(ageGroup, out int order) ? order : 0;
		}
	}
}
