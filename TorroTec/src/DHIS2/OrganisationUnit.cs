/*
 * An organisation unit record with name, id, level, opening date and a parent reference held as an
 * Identifier.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace TorroTec.DHIS2
{
	public class OrganisationUnit : IHasUID
	{
		public string shortName { get; set; }
		public string id { get; set; }
		public string name { get; set; }
		public int level { get; set; }
		public Identifier parent { get; set; }
		public DateTime openingDate { get; set; }

		public OrganisationUnit()
		{
		}

		/// <summary>
		/// The single name fills both name and shortName; when openingDate_ is omitted, the
		/// attribute's constant supplies it.
		/// </summary>
		public OrganisationUnit(string name_, string id_, string parentId, int level_, [Optional, DateTimeConstant(624511296000000000L)] DateTime openingDate_)
		{
			shortName = name_;
			name = name_;
			id = id_;
			parent = new Identifier(parentId);
			level = level_;
			openingDate = openingDate_;
		}
	}
}
