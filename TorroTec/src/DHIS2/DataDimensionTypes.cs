using System;
using System.Runtime.Serialization;

namespace TorroTec.DHIS2
{
	/// <summary>
	/// A DHIS2 DataDimensionType
	/// </summary>
	[DataContract]
	public class DataDimensionTypes
	{
		/// <summary>
		/// Property setters are private so the codes cannot be changed by callers.
		/// </summary>
		public DataDimensionTypes()
		{
		}

		/// <summary>
		/// Declares the data dimension should be disaggregated.
		/// </summary>
		public static string Disaggregation { get; private set; } = "DISAGGREGATION";
		/// <summary>
		/// Declares the data dimension to be an attribute.
		/// </summary>
		public static string Attribute { get; private set; } = "ATTRIBUTE";
	}
}
