/*
 * DHIS2 data element value-type strings for DataElement.valueType. The private setters mean only
 * this class can change them.
 */
using System.Runtime.Serialization;

namespace TorroTec.DHIS2
{
	[DataContract]
	public class DataElementValueTypes
	{
		public DataElementValueTypes()
		{
		}

		public static string Text { get; private set; } = "TEXT";
		public static string Number { get; private set; } = "NUMBER";
		public static string Boolean_ { get; private set; } = "BOOLEAN";
		public static string Date_ { get; private set; } = "DATE";
	}
}
