namespace TorroTec
{
	/// <summary>
	/// The sections a data field belongs to (DataField.Category), as stored in upper case.
	/// </summary>
	public static class DataFieldSections
	{
		public const string Hidden = "HIDDEN";
		public const string Origin = "ORIGIN";
		public const string Location = "LOCATION";
		public const string Specimen = "SPECIMEN";
		public const string Microbiology = "MICROBIOLOGY";
		public const string Microscopy = "MICROSCOPY";
		public const string Disease = "DISEASE";
		public const string RiskFactors = "RISK FACTORS";
		public const string Treatment = "TREATMENT";
		public const string Farm = "FARM";
		public const string Other = "OTHER";
	}
}
