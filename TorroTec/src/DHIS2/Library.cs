using System.Text.RegularExpressions;

namespace TorroTec.DHIS2
{
	/// <summary>
	/// Helpers for the exports to the DHIS2 health platform.
	/// </summary>
	public static partial class Library
	{
		/// <summary>
		/// A DHIS2 identifier (UID): eleven letters or digits, starting with a letter.
		/// </summary>
		public static Regex ValidUidRegex { get; private set; } = new Regex("^[A-Za-z][A-Za-z0-9]{10}$", RegexOptions.Compiled);
	}
}
