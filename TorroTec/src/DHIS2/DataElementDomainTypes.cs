using System.Runtime.Serialization;

namespace TorroTec.DHIS2
{
	/// <summary>
	/// A DHIS2 DataElementDomainType
	/// </summary>
	[DataContract]
	public class DataElementDomainTypes
	{
		/// <summary>
		/// Pick one of these for DataElement.domainType.
		/// </summary>
		public DataElementDomainTypes()
		{
		}

		/// <summary>
		/// This declares this DE to be used for tracker (i.e. event) tracking.
		/// </summary>
		public static string Tracker { get; private set; } = "TRACKER";
		/// <summary>
		/// This declares this DE to be used for an aggregation DataSet.
		/// </summary>
		public static string Aggregate { get; private set; } = "AGGREGATE";
	}
}
