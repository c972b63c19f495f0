/*
 * Specimen codes as static readonly strings. CEREBROSPINAL_FLUID and LOWER_RESPIRATORY_TRACT map
 * to the shorter codes CSF and LOWRESP. The others use their field name as the value.
 */
using System.Runtime.Serialization;

namespace TorroTec.GLASS.Library
{
	/// <summary>
	/// Specimen types valid for GLASS.
	/// </summary>
	[DataContract]
	public class SpecimenTypes
	{
		public SpecimenTypes()
		{

		}

		public static readonly string ANORECTAL = "ANORECTAL";
		public static readonly string BLOOD = "BLOOD";
		public static readonly string CEREBROSPINAL_FLUID = "CSF";

		public static readonly string LOWER_RESPIRATORY_TRACT = "LOWRESP";

		public static readonly string PHARYNGEAL = "PHARYNGEAL";

		public static readonly string STOOL = "STOOL";

		public static readonly string URINE = "URINE";
		public static readonly string UROGENITAL = "UROGENITAL";
	}
}
