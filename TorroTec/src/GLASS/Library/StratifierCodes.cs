/*
 * Stratification codes grouped into nested classes for origin, age group and sex, with one shared
 * UNKNOWN code. Origin pairs each code with a localized description and a fixed English one. All
 * members are static with private setters.
 */
using System.Runtime.Serialization;

namespace TorroTec.GLASS.Library
{
	[DataContract]
	public class StratifierCodes
	{
        public StratifierCodes()
        {

        }

		public static string UNKNOWN { get; private set; } = "UNK";

		[DataContract]
		public class Origin
		{
            public Origin()
            {

            }

			public static string Hospital { get; private set; } = "HO";
			/// <summary>
			/// Read once, when Origin's static initializers run. It holds whatever the resource
			/// lookup returned then, and later culture changes do not update it.
			/// </summary>
			public static string HospitalDesc { get; private set; } = TorroTec_Resources.Resources.HospitalOrigin;
			public static string HospitalDescEnglish { get; private set; } = "Hospital origin";
			public static string Community { get; private set; } = "CO";
			public static string CommunityDesc { get; private set; } = TorroTec_Resources.Resources.CommunityOrigin;
			public static string CommunityDescEnglish { get; private set; } = "Community origin";
		}

		[DataContract]
		public class AgeGroup
		{
            public AgeGroup()
            {

            }

			/// <summary>
			/// Age codes are "lower&lt;upper" labels with two-digit lower bounds, such as
			/// "05&lt;14". The two ends are written "&lt;1" and "85&lt;".
			/// </summary>
			public static string LessThanOne { get; private set; } = "<1";
			public static string _01_04 { get; private set; } = "01<04";
			public static string _05_14 { get; private set; } = "05<14";
			public static string _15_24 { get; private set; } = "15<24";
			public static string _25_34 { get; private set; } = "25<34";
			public static string _35_44 { get; private set; } = "35<44";
			public static string _45_54 { get; private set; } = "45<54";
			public static string _55_64 { get; private set; } = "55<64";
			public static string _65_74 { get; private set; } = "65<74";
			public static string _75_84 { get; private set; } = "75<84";
			public static string EightyFiveAndOlder { get; private set; } = "85<";
		}

		[DataContract]
		public class Sex
		{
            public Sex()
            {

            }

			/// <summary>
			/// Single-letter sex codes.
			/// </summary>
			public static string Male { get; private set; } = "M";
			public static string Female { get; private set; } = "F";
			public static string Other { get; private set; } = "O";
		}

	}

}
