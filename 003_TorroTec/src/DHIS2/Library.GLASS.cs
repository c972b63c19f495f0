using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Json;
using System.Security.Cryptography;
using System.Text;
using Microsoft.VisualBasic.FileIO;

namespace TorroTec.DHIS2
{
	/// <summary>
	/// The GLASS files (RIS and sample statistics, comma separated with the GLASS column names in
	/// the first line) as DHIS2 aggregate data: a data value file (data element, period, org unit,
	/// category option combo, attribute option combo, value), one value per year and combination
	/// summed over sex, age group and origin, and the metadata they need (the laboratory as org
	/// unit below the parent chosen in the options, the data elements and a yearly data set),
	/// added to the options' metadata file. The identifiers are made from the names, so a later
	/// export reuses them.
	/// </summary>
	public static partial class Library
	{
		// The combination DHIS2 has for data without disaggregation.
		private const string DefaultCategoryComboUid = "bjDvmb4bfuf";

		private static readonly string[] GLASS_RIS_Counts = { "RESISTANT", "INTERMEDIATE", "SUSCEPTIBLE", "NONSUSCEPTIBLE", "UNKNOWN_NO_BRKP", "UNKNOWN_NO_AST" };

		/// <summary>
		/// The RIS file: one data element per specimen, pathogen, antibiotic and result, written to
		/// OutputFileName1.
		/// </summary>
		public static void GenerateGLASS_RIS_Export(string risFile, Options options, DataTable allOrganismsTable, DataTable antibioticsTable, Specimen[] specimens, string countryCode, string laboratoryCode)
		{
			GenerateGLASS_Export(risFile, options.OutputFileName1, options, "GLASS RIS", new[] { "SPECIMEN", "PATHOGEN", "ANTIBIOTIC" }, GLASS_RIS_Counts, countryCode, laboratoryCode);
		}

		/// <summary>
		/// The sample file: one data element per specimen (patients sampled), written to
		/// OutputFileName2.
		/// </summary>
		public static void GenerateGLASS_SamplesExport(string samplesFile, Options options, DataTable allOrganismsTable, Specimen[] specimens, string countryCode, string laboratoryCode)
		{
			GenerateGLASS_Export(samplesFile, options.OutputFileName2, options, "GLASS Samples", new[] { "SPECIMEN" }, new[] { "NUMSAMPLEDPATIENTS" }, countryCode, laboratoryCode);
		}

		private static void GenerateGLASS_Export(string glassFile, string outputFile, Options options, string dataSetName, string[] keyColumns, string[] countColumns, string countryCode, string laboratoryCode)
		{
			var orgUnit = new OrganisationUnit($"{countryCode} {laboratoryCode}", NewUid($"ORGUNIT {countryCode} {laboratoryCode}"), options.ParentOrgUnitID, options.ParentOrgUnitLevel + 1);

			// data element name -> (period -> value), in the order met
			var values = new Dictionary<string, Dictionary<string, decimal>>();
			using (var parser = new TextFieldParser(glassFile))
			{
				parser.SetDelimiters(",");
				parser.HasFieldsEnclosedInQuotes = true;
				List<string> header = parser.EndOfData ? new List<string>() : parser.ReadFields().ToList();
				while (!parser.EndOfData)
				{
					string[] fields = parser.ReadFields();
					string key = string.Join(" - ", keyColumns.Select(c => fields[header.IndexOf(c)]));
					string period = fields[header.IndexOf("YEAR")];
					foreach (string count in countColumns)
					{
						string name = $"{dataSetName} - {key} - {count}";
						if (!values.TryGetValue(name, out var periods))
						{
							periods = new Dictionary<string, decimal>();
							values.Add(name, periods);
						}
						decimal.TryParse(fields[header.IndexOf(count)], System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, out decimal value);
						periods[period] = (periods.TryGetValue(period, out decimal sum) ? sum : 0) + value;
					}
				}
			}

			var dataElements = new List<DataElement>();
			using (var writer = new StreamWriter(outputFile, false))
			{
				writer.WriteLine("dataelement,period,orgunit,catoptcombo,attroptcombo,value");
				foreach (var item in values)
				{
					// The short name leaves out the data set name, as DHIS2 takes 50 characters.
					var element = new DataElement(NewUid(item.Key), item.Key, item.Key.Substring(dataSetName.Length + 3), "SUM", DataElementDomainTypes.Aggregate, DataElementValueTypes.Number);
					dataElements.Add(element);
					foreach (var period in item.Value)
						writer.WriteLine($"{element.id},{period.Key},{orgUnit.id},,,{period.Value.ToString(System.Globalization.CultureInfo.InvariantCulture)}");
				}
			}

			// The RIS and the sample export share one metadata file.
			var serializer = new DataContractJsonSerializer(typeof(GLASS_Metadata), new DataContractJsonSerializerSettings { DateTimeFormat = new DateTimeFormat("yyyy-MM-dd") });
			GLASS_Metadata metadata = new GLASS_Metadata();
			if (File.Exists(options.MetadataFileName))
			{
				using (var stream = File.OpenRead(options.MetadataFileName))
					metadata = (GLASS_Metadata)serializer.ReadObject(stream);
			}
			if (!metadata.organisationUnits.Any(o => o.id == orgUnit.id))
				metadata.organisationUnits.Add(orgUnit);
			metadata.dataElements.AddRange(dataElements.Where(e => !metadata.dataElements.Any(m => m.id == e.id)));
			metadata.dataSets.RemoveAll(d => d.name == dataSetName);
			metadata.dataSets.Add(new DataSet(NewUid("DATASET " + dataSetName), dataSetName, dataSetName, "Yearly", DefaultCategoryComboUid, dataElements.Select(e => e.id).ToList(), new List<string> { orgUnit.id }));
			using (var stream = new FileStream(options.MetadataFileName, FileMode.Create, FileAccess.Write))
				serializer.WriteObject(stream, metadata);
		}

		/// <summary>
		/// A DHIS2 identifier made from the text: a letter, then ten letters or digits.
		/// </summary>
		internal static string NewUid(string text)
		{
			const string letters = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ";
			const string alphanumerics = letters + "0123456789";
			byte[] hash;
			using (var sha = SHA256.Create())
				hash = sha.ComputeHash(Encoding.UTF8.GetBytes(text));
			var uid = new StringBuilder();
			uid.Append(letters[hash[0] % letters.Length]);
			for (int i = 1; i < 11; i++)
				uid.Append(alphanumerics[hash[i] % alphanumerics.Length]);
			return uid.ToString();
		}

		[DataContract]
		private class GLASS_Metadata
		{
			[DataMember] public List<OrganisationUnit> organisationUnits { get; set; } = new List<OrganisationUnit>();
			[DataMember] public List<DataElement> dataElements { get; set; } = new List<DataElement>();
			[DataMember] public List<DataSet> dataSets { get; set; } = new List<DataSet>();
		}
	}
}
