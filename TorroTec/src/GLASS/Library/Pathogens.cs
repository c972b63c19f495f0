/*
 * Pathogen codes as static readonly strings that cannot be reassigned. Each value equals its field
 * name except OTHER, whose value is OTHSPP. TOTAL and NEGATIVE are kept apart from the organism
 * codes. The empty constructor adds nothing, since every member is static.
 */
using System.Runtime.Serialization;

namespace TorroTec.GLASS.Library
{
	[DataContract]
	public class Pathogens
	{
		public Pathogens()
		{

		}

		public static readonly string ACISPP = "ACISPP";
		public static readonly string ESCCOL = "ESCCOL";
		public static readonly string HAEINF = "HAEINF";
		public static readonly string KLEPNE = "KLEPNE";
		public static readonly string NEIGON = "NEIGON";
		public static readonly string NEIMEN = "NEIMEN";
		public static readonly string PSEAER = "PSEAER";
		public static readonly string SALPAR = "SALPAR";
		public static readonly string SALSPP = "SALSPP";
		public static readonly string SALTYP = "SALTYP";
		public static readonly string SHISPP = "SHISPP";
		public static readonly string STAAUR = "STAAUR";
		public static readonly string STRPNE = "STRPNE";
		public static readonly string OTHER = "OTHSPP";

		public static readonly string TOTAL = "TOTAL";
		public static readonly string NEGATIVE = "NEGATIVE";
	}
}
