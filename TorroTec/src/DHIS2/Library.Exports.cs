using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Json;
using System.Security.Cryptography;
using System.Text;

namespace TorroTec.DHIS2
{
	/// <summary>
	/// The DHIS2 import files written from the analysis output (a table of the session database):
	/// aggregate data values (CSV: dataelement,period,orgunit,categoryoptioncombo,attributeoptioncombo,value)
	/// for the summaries, events (CSV) for the listings, and the metadata (JSON) that the values
	/// refer to. Every UID is made from a name, so the same name gives the same UID in each run.
	/// </summary>
	public static partial class Library
	{
		private const string DataValueHeader = "dataelement,period,orgunit,categoryoptioncombo,attributeoptioncombo,value";
		private const string EventHeader = "event,status,program,programStage,enrollment,orgUnit,eventDate,dueDate,latitude,longitude,dataElement,value";

		/// <summary>
		/// Number of isolates (or patients) per combination of the row variables, one data value per
		/// summary column. The table is the listing summary: the row variables' values in CODE1 to
		/// CODE3, and the counts per time interval in COLUMN1 to COLUMN{numberOfSummaryColumns},
		/// COLUMN1 being the interval of lowestDate (COLUMN0, unknown date, and COLUMN200, other,
		/// have no period and are left out).
		/// </summary>
		public static void IsolateSummaryExport(SQLiteConnection connection, string tableName, Options options, DataTable allOrganismsTable, Specimen[] specimens, string outputFileName, string countryCode, string laboratoryCode, string rowVariable1, string rowVariable2, string rowVariable3, string columnTimeInterval, int numberOfSummaryColumns, DateTime lowestDate, bool countPatients)
		{
			DataTable table = ReadTable(connection, tableName);
			var rowVariables = new[] { rowVariable1, rowVariable2, rowVariable3 };
			var metadata = new Metadata();
			OrganisationUnit orgUnit = LaboratoryOrgUnit(options, countryCode, laboratoryCode);
			metadata.organisationUnits.Add(orgUnit);
			var lines = new List<string> { DataValueHeader };
			string unit = countPatients ? "Patients" : "Isolates";
			foreach (DataRow row in table.Rows)
			{
				var names = new List<string>();
				for (int v = 0; v < rowVariables.Length; v++)
				{
					string codeColumn = "CODE" + (v + 1);
					if (!string.IsNullOrEmpty(rowVariables[v]) && table.Columns.Contains(codeColumn))
					{
						names.Add(DescribeValue(rowVariables[v], row[codeColumn], allOrganismsTable, specimens));
					}
				}
				DataElement element = AddAggregateElement(metadata, unit + " - " + string.Join(" - ", names));
				for (int i = 1; i <= numberOfSummaryColumns && table.Columns.Contains("COLUMN" + i); i++)
				{
					object value = row["COLUMN" + i];
					if (value != DBNull.Value && !string.IsNullOrWhiteSpace(value.ToString()))
					{
						lines.Add(DataValueLine(element.id, PeriodOf(AddIntervals(lowestDate, columnTimeInterval, i - 1), columnTimeInterval), orgUnit.id, Convert.ToString(value, CultureInfo.InvariantCulture)));
					}
				}
			}

			AddDataSet(metadata, "Isolate summary", PeriodTypeOf(columnTimeInterval), orgUnit);
			File.WriteAllLines(outputFileName, lines);
			WriteMetadata(options, metadata);
		}

		/// <summary>
		/// One event per isolate of the listing, with one data element per listed field known to the
		/// laboratory; written to the first output file.
		/// </summary>
		public static void IsolateListingExport(SQLiteConnection connection, string tableName, Options options, DataField[] labDataFields)
		{
			EventExport(connection, tableName, options, labDataFields, "Isolate listing");
		}

		/// <summary>
		/// One event per isolate alert, like the isolate listing but in its own program.
		/// </summary>
		public static void IsolateAlertListingExport(SQLiteConnection connection, string tableName, Options options, DataField[] databaseFields)
		{
			EventExport(connection, tableName, options, databaseFields, "Isolate alerts");
		}

		/// <summary>
		/// The chosen summary value (e.g. % resistant) per organism, drug and the row variable other
		/// than the specimen date; the specimen date row variable gives the period. The table is the
		/// susceptibility summary: ORGANISM, row variables 2 and 3 in CODE1 and CODE2, and per drug a
		/// column named by the summary type's letter and the drug's complete code (e.g. "R" for
		/// resistant).
		/// </summary>
		public static void PercentSusceptibilitySummaryExport(SQLiteConnection connection, string tableName, Options options, DataTable allOrganismsTable, Specimen[] specimens, string countryCode, string laboratoryCode, SusceptibilitySummaryTypes summaryType, Drug[] labDrugs, string rowVariable2, string rowTimeInterval2, string rowVariable3, string rowTimeInterval3)
		{
			DataTable table = ReadTable(connection, tableName);
			bool dateIs2 = rowVariable2 == CommonFields.Specimen.SpecimenDate;
			string dateColumn = dateIs2 ? "CODE1" : "CODE2";
			string timeInterval = dateIs2 ? rowTimeInterval2 : rowTimeInterval3;
			string otherVariable = dateIs2 ? rowVariable3 : rowVariable2;
			string otherColumn = dateIs2 ? "CODE2" : "CODE1";
			string prefix = ColumnNameCode(summaryType);

			var metadata = new Metadata();
			OrganisationUnit orgUnit = LaboratoryOrgUnit(options, countryCode, laboratoryCode);
			metadata.organisationUnits.Add(orgUnit);
			var lines = new List<string> { DataValueHeader };
			foreach (DataRow row in table.Rows)
			{
				if (!TryParsePeriodCode(Convert.ToString(row[dateColumn], CultureInfo.InvariantCulture), timeInterval, out string period))
				{
					continue;
				}
				string key = DescribeValue(CommonFields.Microbiology.Organism, row[CommonFields.Microbiology.Organism], allOrganismsTable, specimens);
				if (table.Columns.Contains(otherColumn))
				{
					key += " - " + DescribeValue(otherVariable, row[otherColumn], allOrganismsTable, specimens);
				}
				foreach (Drug drug in labDrugs ?? new Drug[0])
				{
					string column = prefix + drug.DrugCodeComplete;
					if (string.IsNullOrEmpty(drug.DrugCodeComplete) || !table.Columns.Contains(column) || row[column] == DBNull.Value || string.IsNullOrWhiteSpace(row[column].ToString()))
					{
						continue;
					}
					DataElement element = AddAggregateElement(metadata, summaryType + " - " + key + " - " + (drug.DrugCodeDisplay ?? drug.DrugCodeComplete));
					lines.Add(DataValueLine(element.id, period, orgUnit.id, Convert.ToString(row[column], CultureInfo.InvariantCulture)));
				}
			}

			AddDataSet(metadata, "Susceptibility summary", PeriodTypeOf(timeInterval), orgUnit);
			File.WriteAllLines(options.OutputFileName1, lines);
			WriteMetadata(options, metadata);
		}

		/// <summary>
		/// The letter that names a summary type's columns in the susceptibility summary.
		/// </summary>
		private static string ColumnNameCode(SusceptibilitySummaryTypes summaryType)
		{
			switch (summaryType)
			{
				case SusceptibilitySummaryTypes.Susceptible: return SusceptibilitySummaryTypeColumnNameCodes.Susceptible;
				case SusceptibilitySummaryTypes.Resistant: return SusceptibilitySummaryTypeColumnNameCodes.Resistant;
				case SusceptibilitySummaryTypes.NonSusceptible: return SusceptibilitySummaryTypeColumnNameCodes.NonSusceptible;
				case SusceptibilitySummaryTypes.NonResistant: return SusceptibilitySummaryTypeColumnNameCodes.NonResistant;
				case SusceptibilitySummaryTypes.Intermediate: return SusceptibilitySummaryTypeColumnNameCodes.Intermediate;
				case SusceptibilitySummaryTypes.SusceptibleDoseDependent: return SusceptibilitySummaryTypeColumnNameCodes.SusceptibleDoseDependent;
				case SusceptibilitySummaryTypes.WildType: return SusceptibilitySummaryTypeColumnNameCodes.WildType;
				case SusceptibilitySummaryTypes.NonWildType: return SusceptibilitySummaryTypeColumnNameCodes.NonWildType;
				default: return string.Empty;
			}
		}

		/// <summary>
		/// The period of a summary row's date value, written per interval as the analysis groups
		/// it: a date (d), "05-2021" (m), "20212" (q, year and quarter), "2021" (yyyy). A week
		/// number alone has no year and gives no period.
		/// </summary>
		private static bool TryParsePeriodCode(string text, string interval, out string period)
		{
			text = (text ?? string.Empty).Trim();
			period = null;
			switch ((interval ?? string.Empty).ToLowerInvariant())
			{
				case "m":
					if (System.Text.RegularExpressions.Regex.IsMatch(text, "^[0-9]{2}-[0-9]{4}$"))
					{
						period = text.Substring(3, 4) + text.Substring(0, 2);
					}
					break;
				case "q":
					if (System.Text.RegularExpressions.Regex.IsMatch(text, "^[0-9]{4}[1-4]$"))
					{
						period = text.Substring(0, 4) + "Q" + text.Substring(4, 1);
					}
					break;
				case "yyyy":
					if (System.Text.RegularExpressions.Regex.IsMatch(text, "^[0-9]{4}$"))
					{
						period = text;
					}
					break;
				case "w":
					break;
				default:
					if (DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime date))
					{
						period = PeriodOf(date, "d");
					}
					break;
			}
			return period != null;
		}

		/// <summary>
		/// Events of one program and stage; each isolate row is one event at its laboratory (the
		/// LABORATORY column, else one unit "CALNEVIO"), dated by the specimen date.
		/// </summary>
		private static void EventExport(SQLiteConnection connection, string tableName, Options options, DataField[] fields, string programName)
		{
			DataTable table = ReadTable(connection, tableName);
			var metadata = new Metadata();
			var elements = new Dictionary<DataColumn, DataElement>();
			foreach (DataColumn column in table.Columns)
			{
				DataField field = (fields ?? new DataField[0]).FirstOrDefault(f => string.Equals(f.dbName, column.ColumnName, StringComparison.OrdinalIgnoreCase));
				if (string.IsNullOrEmpty(field.dbName))
				{
					continue;
				}
				string description = string.IsNullOrEmpty(field.Description) ? field.dbName : field.Description;
				string valueType = field.dbType == FieldTypes.Date_ ? DataElementValueTypes.Date_ : DataElementValueTypes.Text;
				var element = new DataElement(GenerateUid("DE:" + programName + ":" + field.dbName), description, field.dbName, "NONE", DataElementDomainTypes.Tracker, valueType);
				elements[column] = element;
				metadata.dataElements.Add(element);
			}

			string programId = GenerateUid("PR:" + programName);
			string stageId = GenerateUid("PS:" + programName);
			var lines = new List<string> { EventHeader };
			int rowNumber = 0;
			foreach (DataRow row in table.Rows)
			{
				rowNumber++;
				string laboratory = table.Columns.Contains(CommonFields.Hidden.Laboratory) ? Convert.ToString(row[CommonFields.Hidden.Laboratory]) : string.Empty;
				if (string.IsNullOrWhiteSpace(laboratory))
				{
					laboratory = "CALNEVIO";
				}
				OrganisationUnit orgUnit = AddOrgUnit(metadata, options, laboratory);
				string eventDate = string.Empty;
				if (table.Columns.Contains(CommonFields.Specimen.SpecimenDate) && DateTime.TryParse(Convert.ToString(row[CommonFields.Specimen.SpecimenDate], CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime specimenDate))
				{
					eventDate = specimenDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
				}
				string eventId = GenerateUid("EV:" + programName + ":" + tableName + ":" + rowNumber);
				foreach (var pair in elements)
				{
					object value = row[pair.Key];
					if (value == DBNull.Value || string.IsNullOrWhiteSpace(value.ToString()))
					{
						continue;
					}
					string text = value is DateTime date ? date.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture);
					lines.Add(string.Join(",", new[] { eventId, "COMPLETED", programId, stageId, string.Empty, orgUnit.id, eventDate, eventDate, string.Empty, string.Empty, pair.Value.id, CsvField(text) }));
				}
			}

			var stage = new ProgramStage(programName, stageId, programId, elements.Values.ToList());
			metadata.programStages.Add(stage);
			metadata.programs.Add(new Program("CALNEVIO - " + programName, programId, "WITHOUT_REGISTRATION", metadata.organisationUnits, new List<ProgramStage> { stage }));
			File.WriteAllLines(options.OutputFileName1, lines);
			WriteMetadata(options, metadata);
		}

		private static DataTable ReadTable(SQLiteConnection connection, string tableName)
		{
			var table = new DataTable();
			using (var command = new SQLiteCommand(string.Format("SELECT * FROM [{0}]", tableName), connection))
			using (var reader = command.ExecuteReader())
			{
				table.Load(reader);
			}
			return table;
		}

		/// <summary>
		/// A DHIS2 UID made from a name: a letter, then ten letters or digits.
		/// </summary>
		public static string GenerateUid(string name)
		{
			const string letters = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ";
			const string alphanumerics = letters + "0123456789";
			byte[] hash;
			using (var sha = SHA1.Create())
			{
				hash = sha.ComputeHash(Encoding.UTF8.GetBytes(name ?? string.Empty));
			}
			var uid = new StringBuilder(letters[hash[0] % letters.Length].ToString());
			for (int i = 1; i <= 10; i++)
			{
				uid.Append(alphanumerics[hash[i] % alphanumerics.Length]);
			}
			return uid.ToString();
		}

		private static OrganisationUnit LaboratoryOrgUnit(Options options, string countryCode, string laboratoryCode)
		{
			string name = string.Format("{0}-{1}", countryCode, laboratoryCode);
			return new OrganisationUnit(name, GenerateUid("OU:" + name), options.ParentOrgUnitID, options.ParentOrgUnitLevel + 1);
		}

		private static OrganisationUnit AddOrgUnit(Metadata metadata, Options options, string name)
		{
			string id = GenerateUid("OU:" + name);
			OrganisationUnit orgUnit = metadata.organisationUnits.FirstOrDefault(o => o.id == id);
			if (orgUnit == null)
			{
				orgUnit = new OrganisationUnit(name, id, options.ParentOrgUnitID, options.ParentOrgUnitLevel + 1);
				metadata.organisationUnits.Add(orgUnit);
			}
			return orgUnit;
		}

		private static DataElement AddAggregateElement(Metadata metadata, string name)
		{
			string id = GenerateUid("DE:" + name);
			DataElement element = metadata.dataElements.FirstOrDefault(d => d.id == id);
			if (element == null)
			{
				// DHIS2 allows 50 characters in a short name; the constructor adds 11.
				element = new DataElement(id, name, name.Length > 39 ? name.Substring(0, 30) + " " + id.Substring(0, 8) : name, "SUM", DataElementDomainTypes.Aggregate, DataElementValueTypes.Number);
				metadata.dataElements.Add(element);
			}
			return element;
		}

		private static void AddDataSet(Metadata metadata, string name, string periodType, OrganisationUnit orgUnit)
		{
			string dataSetName = "CALNEVIO - " + name;
			// bjDvmb4bfuf: the UID of DHIS2's own "default" category combination.
			metadata.dataSets.Add(new DataSet(GenerateUid("DS:" + name), dataSetName, dataSetName, periodType, "bjDvmb4bfuf", metadata.dataElements.Select(d => d.id).ToList(), new List<string> { orgUnit.id }));
		}

		/// <summary>
		/// The value of a row variable as written in a data element name: organism and specimen
		/// codes by their names, anything else as it is.
		/// </summary>
		private static string DescribeValue(string variable, object value, DataTable allOrganismsTable, Specimen[] specimens)
		{
			string code = Convert.ToString(value, CultureInfo.InvariantCulture)?.Trim() ?? string.Empty;
			if (variable == CommonFields.Microbiology.Organism && allOrganismsTable != null && allOrganismsTable.Columns.Contains(CodeLookup.OrganismColumns.OrgCode.ColumnName))
			{
				DataRow organism = allOrganismsTable.Rows.Cast<DataRow>().FirstOrDefault(r => string.Equals(Convert.ToString(r[CodeLookup.OrganismColumns.OrgCode.ColumnName]), code, StringComparison.OrdinalIgnoreCase));
				if (organism != null)
				{
					return Convert.ToString(organism[CodeLookup.OrganismColumns.Organism.ColumnName]);
				}
			}
			else if (variable == CommonFields.Specimen.SpecimenType && specimens != null)
			{
				Specimen specimen = specimens.FirstOrDefault(s => string.Equals(s.SpecimenCode, code, StringComparison.OrdinalIgnoreCase));
				if (!string.IsNullOrEmpty(specimen.SpecimenName))
				{
					return specimen.SpecimenName;
				}
			}
			return code;
		}

		private static string DataValueLine(string dataElement, string period, string orgUnit, string value)
		{
			return string.Join(",", dataElement, period, orgUnit, string.Empty, string.Empty, CsvField(value));
		}

		private static string CsvField(string text)
		{
			if (text.IndexOfAny(new[] { ',', '"', '\r', '\n' }) >= 0)
			{
				return "\"" + text.Replace("\"", "\"\"") + "\"";
			}
			return text;
		}

		/// <summary>
		/// Interval codes of the analysis: d, w, m, q, yyyy (anything else is a month).
		/// </summary>
		private static string PeriodTypeOf(string interval)
		{
			switch ((interval ?? string.Empty).ToLowerInvariant())
			{
				case "d": return "Daily";
				case "w": return "Weekly";
				case "q": return "Quarterly";
				case "yyyy": return "Yearly";
				default: return "Monthly";
			}
		}

		/// <summary>
		/// The DHIS2 period holding a date: 20240131, 2024W5, 202401, 2024Q1 or 2024.
		/// </summary>
		public static string PeriodOf(DateTime date, string interval)
		{
			switch (PeriodTypeOf(interval))
			{
				case "Daily":
					return date.ToString("yyyyMMdd", CultureInfo.InvariantCulture);
				case "Weekly":
					return string.Format("{0}W{1}", ISOWeekYear(date), ISOWeek(date));
				case "Quarterly":
					return string.Format("{0}Q{1}", date.Year, (date.Month + 2) / 3);
				case "Yearly":
					return date.Year.ToString(CultureInfo.InvariantCulture);
				default:
					return date.ToString("yyyyMM", CultureInfo.InvariantCulture);
			}
		}

		private static int ISOWeek(DateTime date)
		{
			// The Thursday of the date's week decides its week and year.
			DateTime thursday = date.AddDays(3 - ((int)date.DayOfWeek + 6) % 7);
			return (thursday.DayOfYear - 1) / 7 + 1;
		}

		private static int ISOWeekYear(DateTime date)
		{
			return date.AddDays(3 - ((int)date.DayOfWeek + 6) % 7).Year;
		}

		private static DateTime AddIntervals(DateTime date, string interval, int count)
		{
			switch (PeriodTypeOf(interval))
			{
				case "Daily": return date.AddDays(count);
				case "Weekly": return date.AddDays(7 * count);
				case "Quarterly": return date.AddMonths(3 * count);
				case "Yearly": return date.AddYears(count);
				default: return date.AddMonths(count);
			}
		}

		/// <summary>
		/// Adds the new metadata to the metadata file (several exports of one analysis share it);
		/// an object already in the file by UID is kept. No file name: nothing is written.
		/// </summary>
		private static void WriteMetadata(Options options, Metadata metadata)
		{
			if (string.IsNullOrEmpty(options.MetadataFileName))
			{
				return;
			}
			var serializer = new DataContractJsonSerializer(typeof(Metadata), new DataContractJsonSerializerSettings { DateTimeFormat = new DateTimeFormat("yyyy-MM-dd") });
			if (File.Exists(options.MetadataFileName))
			{
				Metadata existing;
				using (var stream = File.OpenRead(options.MetadataFileName))
				{
					existing = (Metadata)serializer.ReadObject(stream);
				}
				Merge(existing.organisationUnits, metadata.organisationUnits);
				Merge(existing.dataElements, metadata.dataElements);
				Merge(existing.dataSets, metadata.dataSets);
				Merge(existing.programs, metadata.programs);
				Merge(existing.programStages, metadata.programStages);
				metadata = existing;
			}
			using (var stream = File.Create(options.MetadataFileName))
			{
				serializer.WriteObject(stream, metadata);
			}
		}

		private static void Merge<T>(List<T> into, List<T> items) where T : IHasUID
		{
			into.AddRange(items.Where(i => !into.Any(e => e.id == i.id)));
		}

		[DataContract]
		private class Metadata
		{
			[DataMember] public List<OrganisationUnit> organisationUnits = new List<OrganisationUnit>();
			[DataMember] public List<DataElement> dataElements = new List<DataElement>();
			[DataMember] public List<DataSet> dataSets = new List<DataSet>();
			[DataMember] public List<Program> programs = new List<Program>();
			[DataMember] public List<ProgramStage> programStages = new List<ProgramStage>();
		}
	}
}
