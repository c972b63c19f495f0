using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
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
			var metadata = new Metadata();
			OrganisationUnit orgUnit = AddOrgUnit(metadata, options, string.Format("{0}-{1}", countryCode, laboratoryCode));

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

			using (var writer = new StreamWriter(outputFile, false))
			{
				writer.WriteLine("dataelement,period,orgunit,catoptcombo,attroptcombo,value");
				foreach (var item in values)
				{
					DataElement element = AddAggregateElement(metadata, item.Key);
					foreach (var period in item.Value)
						writer.WriteLine(DataValueLine(element.id, period.Key, orgUnit.id, period.Value.ToString(System.Globalization.CultureInfo.InvariantCulture)));
				}
			}

			// The RIS and the sample export share one metadata file.
			AddDataSet(metadata, dataSetName, "Yearly", orgUnit);
			WriteMetadata(options, metadata);
		}
	}
}
