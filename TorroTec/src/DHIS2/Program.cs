/*
 * Program and program stage records that reference related objects only by id. The constructors
 * take full OrganisationUnit, ProgramStage or DataElement objects and keep just each one's id,
 * wrapped in an Identifier or a ProgramStageDataElement.
 */
using System.Collections.Generic;
using System.Linq;

namespace TorroTec.DHIS2
{
	#region Programs
	public class Program : IHasUID
	{
		public string name { get; set; }
		public string id { get; set; }
		public string shortName { get; set; }
		public string programType { get; set; }
		public List<Identifier> organisationUnits { get; set; }
		public List<Identifier> programStages { get; set; }

		public Program()
		{

		}

		/// <summary>
		/// shortName copies name; an empty orgUnits or programStages_ list gives an empty reference
		/// list, while a null one makes Select throw.
		/// </summary>
		public Program(string name_, string id_, string programType_, List<OrganisationUnit> orgUnits, List<ProgramStage> programStages_)
		{
			name = name_;
			shortName = name_;
			id = id_;
			programType = programType_;
			organisationUnits = orgUnits.Select(o => new Identifier(o.id)).ToList();
			programStages = programStages_.Select(o => new Identifier(o.id)).ToList();
		}
	}


	public class ProgramStage : IHasUID
	{
		public string name { get; set; }
		public string id { get; set; }
		public Identifier program { get; set; }
		public List<ProgramStageDataElement> programStageDataElements { get; set; }

		public ProgramStage()
		{

		}

		public ProgramStage(string name_, string programStageId_, string programId, List<DataElement> dataElements)
		{
			name = name_;
			id = programStageId_;
			program = new Identifier(programId);
			// Each data element becomes a ProgramStageDataElement holding only its id, in input
			// order.
			programStageDataElements = dataElements.Select(d => new ProgramStageDataElement(d.id)).ToList();
		}
	}

	public class ProgramStageDataElement
	{
		public Identifier dataElement { get; set; }

		public ProgramStageDataElement()
		{

		}

		public ProgramStageDataElement(string dataElementId)
		{
			dataElement = new Identifier(dataElementId);
		}
	}
	#endregion
}
