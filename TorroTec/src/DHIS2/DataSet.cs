/*
 * Plain data classes describing a data set, its element links, identifier references and sharing
 * settings. The full DataSet constructor turns lists of raw id strings into Identifier and
 * DataSetElement objects, so the whole graph can be built from ids alone.
 */
using System.Collections.Generic;
using System.Linq;

namespace TorroTec.DHIS2
{
	#region Data Sets
	public class DataSet : IHasUID
	{
		public string id { get; set; }
		public string name { get; set; }
		public string shortName { get; set; }
		public string periodType { get; set; }
		public Identifier categoryCombo { get; set; }
		public List<DataSetElement> dataSetElements { get; set; }
		public List<Identifier> organisationUnits { get; set; }
		/// <summary>
		/// Every DataSet starts with its own Sharing object carrying that class's default public
		/// string, so sharing is not null after construction.
		/// </summary>
		public Sharing sharing { get; set; } = new Sharing();

		public DataSet()
		{

		}

		public DataSet(string id_, string name_, string shortName_, string periodType_, string categoryComboId, List<string> elementIds, List<string> orgUnits)
		{
			id = id_;
			name = name_;
			shortName = shortName_;
			periodType = periodType_;
			categoryCombo = new Identifier(categoryComboId);
			// Uses the id assigned above, so each element points back to this data set; moving
			// this above the id assignment would link every element to a null id.
			dataSetElements = elementIds.Select(e => new DataSetElement(e, id)).ToList();
			organisationUnits = orgUnits.Select(o => new Identifier(o)).ToList();
		}
	}

	public class DataSetElement
	{
		public Identifier dataElement { get; set; }
		public Identifier dataSet { get; set; }

		public DataSetElement()
		{

		}

		public DataSetElement(string dataElementId, string dataSetId)
		{
			dataElement = new Identifier(dataElementId);
			dataSet = new Identifier(dataSetId);
		}
	}


	public class Identifier : IHasUID
	{
		public string id { get; set; }

		public Identifier()
		{

		}

		public Identifier(string id_)
		{
			id = id_;
		}
	}


	public class Sharing
	{
		public string @public { get; set; } = "rwrw----";

		public Sharing()
		{

		}
	}


	#endregion
}
