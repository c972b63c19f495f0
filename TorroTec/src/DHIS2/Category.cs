/*
 * Data contracts for DHIS2 metadata: categories, category combinations, options, option
 * combinations and data elements. DataMember names set the serialized keys. The types refer to one
 * another through Identifier objects holding ids rather than nested objects. Each has an empty
 * constructor and one that fills its members in code.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace TorroTec.DHIS2
{
	[DataContract]
	[Serializable]
	public class Category : IHasUID
	{
		public Category()
		{
		}

		/// <summary>
		/// The list reference is stored as given.
		/// </summary>
		public Category(string id_, string name_, string shortName_, string code_, string dataDimensionType_, string dataDimension_, List<Identifier> categoryOptions_)
		{
			id = id_;
			name = name_;
			shortName = shortName_;
			code = code_;
			dataDimensionType = dataDimensionType_;
			dataDimension = dataDimension_;
			categoryOptions = categoryOptions_;
		}

		[DataMember(Name = "id")]
		public string id { get; set; }
		[DataMember(Name = "name")]
		public string name { get; set; }
		[DataMember(Name = "shortName")]
		public string shortName { get; set; }
		[DataMember(Name = "code")]
		public string code { get; set; }
		[DataMember(Name = "dataDimensionType")]
		public string dataDimensionType { get; set; }//one of DATA_DIMENSION_TYPES
		[DataMember(Name = "dataDimension")]
		public string dataDimension { get; set; }
		[DataMember(Name = "categoryOptions")]
		public List<Identifier> categoryOptions { get; set; }
	}

	/// <summary>
	/// Lists its categories by Identifier.
	/// </summary>
	[DataContract]
	[Serializable]
	public class CategoryCombination : IHasUID
	{
		public CategoryCombination()
		{
		}

		public CategoryCombination(string id_, string name_, string code_, string dataDimensionType_, List<Identifier> categories_)
		{
			id = id_;
			name = name_;
			code = code_;
			dataDimensionType = dataDimensionType_;
			categories = categories_;
		}

		[DataMember(Name = "id")]
		public string id { get; set; }
		[DataMember(Name = "name")]
		public string name { get; set; }
		[DataMember(Name = "code")]
		public string code { get; set; }
		[DataMember(Name = "dataDimensionType")]
		public string dataDimensionType { get; set; }//one of DATA_DIMENSION_TYPES
		[DataMember(Name = "categories")]
		public List<Identifier> categories { get; set; }
	}

	[DataContract]
	[Serializable]
	public class CategoryOption : IHasUID
	{
		public CategoryOption()
		{
		}

		public CategoryOption(string id_, string name_, string shortName_)
		{
			id = id_;
			name = name_;
			shortName = shortName_;
		}

		[DataMember(Name = "id")]
		public string id { get; set; }
		[DataMember(Name = "name")]
		public string name { get; set; }
		[DataMember(Name = "shortName")]
		public string shortName { get; set; }
		/// <summary>
		/// Initialized so instances built through either constructor start with a non-null Sharing.
		/// </summary>
		[DataMember(Name = "sharing")]
		public Sharing sharing { get; set; } = new Sharing();
	}

	[DataContract]
	[Serializable]
	public class CategoryOptionCombination : IHasUID
	{
		public CategoryOptionCombination()
		{
		}

		/// <summary>
		/// Plain ids are wrapped, so ["a","b"] becomes two Identifiers. A null list throws
		/// ArgumentNullException from Select.
		/// </summary>
		public CategoryOptionCombination(string id_, string name_, string categoryComboId_, List<string> categoryOptions_)
		{
			id = id_;
			name = name_;
			categoryCombo = new Identifier(categoryComboId_);
			categoryOptions = categoryOptions_.Select(id => new Identifier(id)).ToList();
		}

		[DataMember(Name = "id")]
		public string id { get; set; }
		[DataMember(Name = "name")]
		public string name { get; set; }
		[DataMember(Name = "categoryCombo")]
		public Identifier categoryCombo {get;set;}
		[DataMember(Name = "categoryOptions")]
		public List<Identifier> categoryOptions {get;set;}
	}

	[DataContract]
	[Serializable]
	public class DataElement : IHasUID
	{
		public DataElement()
		{
		}

		/// <summary>
		/// Both names get the "CALNEVIO - " prefix; shortName grows by nine characters, which counts
		/// against any length limit on it.
		/// </summary>
		public DataElement(string id_, string name_, string shortName_, string aggregationType_, string domainType_, string valueType_, string categoryComboUid_ = "")
		{
			id = id_;
			name = "CALNEVIO - " + name_;
			shortName = "CALNEVIO - " + shortName_;
			aggregationType = aggregationType_;
			domainType = domainType_;
			valueType = valueType_;

			// An empty or whitespace uid, including the default, leaves categoryCombo null.
			if (!string.IsNullOrWhiteSpace(categoryComboUid_))
			{
				categoryCombo = new Identifier(categoryComboUid_);
			}
		}

		[DataMember(Name = "id")]
		public string id { get; set; }
		[DataMember(Name = "name")]
		public string name { get; set; }
		[DataMember(Name = "shortName")]
		public string shortName { get; set; }
		[DataMember(Name = "aggregationType")]
		public string aggregationType { get; set; }
		[DataMember(Name = "domainType")]
		public string domainType { get; set; }
		[DataMember(Name = "valueType")]
		public string valueType { get; set; }
		[DataMember(Name = "categoryCombo")]
		public Identifier categoryCombo { get; set; }
	}
}
