/*
 * Run settings: a parent organisation unit id and level, three output file names and a metadata
 * file name.
 */
namespace TorroTec.DHIS2
{
    public struct Options
		{
			public string ParentOrgUnitID;
			public int ParentOrgUnitLevel;
			public string OutputFileName1;
			public string OutputFileName2;
			public string OutputFileName3;
			public string MetadataFileName;

			/// <summary>
			/// Resets the caller's struct through ref: strings become empty rather than null, and
			/// the level becomes 1 rather than the default 0.
			/// </summary>
			public static void Initailize(ref Options options_)
			{
				options_.ParentOrgUnitID = string.Empty;
				options_.ParentOrgUnitLevel = 1;
				options_.OutputFileName1 = string.Empty;
				options_.OutputFileName2 = string.Empty;
				options_.OutputFileName3 = string.Empty;
				options_.MetadataFileName = string.Empty;
			}
		}
}
