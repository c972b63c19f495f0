namespace TorroTec.DHIS2
{
	/// <summary>
	/// A metadata object of the health platform that carries its own unique id (the JSON "id" field).
	/// </summary>
	public interface IHasUID
	{
		string id { get; set; }
	}
}
