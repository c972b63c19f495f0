/*
 * Read-only description of one column: its .NET type plus string length, decimal precision and
 * scale, all fixed at construction through private setters.
 */
using System;
using System.Data.OleDb;

namespace TorroTec.DataManipulation
{
	public class dBASE_Field
	{

		public dBASE_Field(Type t, long maxStringLength_, long decimalPrecision_, long decimalScale_)
		{
			FieldType = t;
			MaxStringLength = maxStringLength_;
			DecimalPrecision = decimalPrecision_;
			DecimalScale = decimalScale_;
		}

		public Type FieldType { get; private set; }
		public long MaxStringLength { get; private set; }
		public long DecimalPrecision { get; private set; }
		public long DecimalScale { get; private set; }
    }
}
