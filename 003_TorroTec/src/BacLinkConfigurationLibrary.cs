namespace TorroTec
{
	/// <summary>
	/// Conventions of the BacLink configuration files.
	/// </summary>
	public static partial class BacLinkConfigurationLibrary
	{
		/// <summary>
		/// Separates the local field names of one entry when a value is taken from several columns
		/// (e.g. "LASTNAME|FIRSTNAME").
		/// </summary>
		public const string MultipleFieldConfigurationFileDelimiter = "|";

		/// <summary>
		/// Joins the values of those columns in the converted value.
		/// </summary>
		public const string MultipleFieldOutputDelimiter = " ";
	}
}
