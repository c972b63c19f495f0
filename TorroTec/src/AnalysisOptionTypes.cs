namespace TorroTec
{
	/// <summary>
	/// The test method number of an antibiotic result (the numbers of Drug.TestCodes: 0 disk, 1 MIC, 2 Etest).
	/// </summary>
	public enum AST_Method
	{
		AST_Method_DiskDiffusion = 0,
		AST_Method_MIC = 1,
		AST_Method_Etest = 2
	}

	/// <summary>
	/// How the start and end dates of a cluster detection analysis are set (the option buttons of the
	/// cluster alert options: 0 the first or last isolate found, 1 a date the user gives).
	/// </summary>
	public enum ClusterDetectionDateTypes
	{
		FirstIsolateFound_CDC = 0,
		LastIsolateFound_CDC = 0,
		Specify_CDC = 1
	}

	/// <summary>
	/// Where a geographical file of a cluster detection analysis comes from: 0 made automatically, 1 a file the user gives.
	/// </summary>
	public enum FileGenerationSource
	{
		AutomaticallyCreated = 0,
		UserSpecified = 1
	}
}
