/*
 * Maintains the session's temporary valid-entries file, which holds "[Code list: ...]" sections.
 * CopyValidEntryInfo filters a configuration file into a new temporary file and swaps it in under
 * the session name. SaveNewCodesToTempFile calls it first to drop a field's old section, then
 * appends a fresh section with the field's list settings and user codes. MatchOrganismCodeQuick
 * turns organism codes into display names from fixed tables, falling back to a lookup in
 * s_allOrganismsTable. CreateUserCodeFile makes an empty code file in the requested format, and
 * static fields hold loaded lists with the language they were loaded in.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using TorroTec;
using static CALNEVIO.Globals;
using static CALNEVIO.modDatabaseTools;
using static TorroTec.String_Ext;
using DictionaryEntry = TorroTec.DictionaryInfoEntry;
using DataManipulation = TorroTec.DataManipulation;

namespace CALNEVIO
{
	internal static partial class modConfigurationRoutines
	{
		#region "Strings"

		/// <summary>
		/// Column separator for configuration file tables; it can be changed only from inside this
		/// class.
		/// </summary>
		public static char ConfigFileTableDelimiter { get; private set; } = ',';

		/// <summary>
		/// Fixed column names for code tables; the private setters keep code outside this class
		/// from renaming them.
		/// </summary>
		public class CodeTableColumns
		{
			public static string Code { get; private set; } = "CODE";
			public static string Description { get; private set; } = "DESCRIPTION";
		}

		/// <summary>
		/// Field names from CommonFields.Hidden kept in a set, so membership checks are
		/// constant-time and duplicates collapse.
		/// </summary>
		private static HashSet<string> ForceHiddenFields { get; set; } = new HashSet<string>()
		{
			CommonFields.Hidden.Origin,
			CommonFields.Hidden.SpecimenTypeNumeric,
			CommonFields.Hidden.DateOfDataEntry,
			CommonFields.Hidden.OrganismType
		};

		#endregion

		#region "Configuration File: Valid entries"

		/// <summary>
		/// Returns info about valid entries for field numbers dictated by [Code list:...] sections in configuration file
		/// </summary>
		/// <param name="TheLabDataFields"></param>
		/// <param name="SourceFilePath"></param>
		/// <param name="SourceFileName"></param>
		/// <param name="CurrentFieldNumber"></param>
		public static void CopyValidEntryInfo(ref DataField[] TheLabDataFields, ref string SourceFilePath, ref string SourceFileName, ref int CurrentFieldNumber)
		{
			// Path and name are joined directly, so SourceFilePath must already end with a
			// directory separator.
			var inputFileSpec = SourceFilePath + SourceFileName;
			// The output name always differs from the session's valid entries file (toggling the trailing
			// 'X' <-> 'Y'). The new file is written first, then the old one is deleted and the new one is
			// renamed into place under the session name.
			var BaseFileName = Microsoft.VisualBasic.Strings.Left(TempFileValidEntriesSession, Microsoft.VisualBasic.Strings.Len(TempFileValidEntriesSession) - 1);
			// Example: "VALIDX" gives base "VALID", and since its last character is "X" the temp
			// name is "VALIDY"; "VALIDY" or "VALIDA" both give "VALIDX". The temp name can never
			// equal the session name, so the session file can be read as input while the new file
			// is written.
			var TempFileName = BaseFileName + (Microsoft.VisualBasic.Strings.Right(TempFileValidEntriesSession, 1) != "X" ? "X" : "Y");
			// Removes any existing file under the temp name before it is recreated.
			if (File.Exists(TemporaryFilesPath + TempFileName))
			{
				File.Delete(TemporaryFilesPath + TempFileName);
			}

			// Both streams are closed by the using blocks before the delete and move at the end,
			// which could not replace a file that is still open.
			using (StreamReader readerSource = new(inputFileSpec))
			{
				using (StreamWriter writerDestination = new(TemporaryFilesPath + TempFileName))
				{
					bool insideRelevantSection = false;
					while (!readerSource.EndOfStream)
					{
						// Lines are trimmed, so copied lines lose their indentation and trailing
						// spaces.
						string SourceLine = readerSource.ReadLine().Trim();

						// Blank lines are written even inside sections that are being skipped.
						if (string.IsNullOrEmpty(SourceLine))
						{
							writerDestination.WriteLine();
						}

						else
						{
							// Section markers ("[...]") start a new section. Other lines are copied through or
							// skipped depending on the insideRelevantSection flag.
							if ((Strings.Left(SourceLine, 1) ?? "") == ("["))
							{
								string UpperLine = SourceLine.NullSafeUpperInvariant();
								// Every new section header resets the flag, so lines of sections
								// that are not code lists are dropped.
								insideRelevantSection = false;

								// "Error checking:" sections are treated the same as "Code list:" sections
								UpperLine = UpperLine.Replace("ERROR CHECKING", "CODE LIST");

								// InStr is 1-based, so a result of 1 means the upper-cased line
								// starts with the marker, which makes the header match
								// case-insensitive. Example: "[Error checking: AGE ]" becomes
								// "[CODE LIST: AGE ]", the text after the colon is " AGE ]",
								// dropping the last character and trimming leaves "AGE".
								if (Strings.InStr(UpperLine, "[CODE LIST:", CompareMethod.Binary) == 1)
								{
									// We don't want the opening square bracket and the colon
									var FieldNumberFieldName = Strings.Mid(UpperLine, Strings.InStr(UpperLine, ":", CompareMethod.Binary) + 1);

									// Get rid of the square bracket and the white space surrounding it
									FieldNumberFieldName = Strings.Left(FieldNumberFieldName, Strings.Len(FieldNumberFieldName) - 1).Trim();

									// Are the field names valid?
									bool FieldNameIsValid = false;
									// Fields are scanned from index 1 through UBound inclusive;
									// element 0 is not examined.
									for (int FieldNumber = 1, loopTo = Information.UBound(TheLabDataFields, 1); FieldNumber <= loopTo; FieldNumber++)
									{
										// Both sides are upper-cased, so a field name matches
										// regardless of its case in either place.
										if ((FieldNumberFieldName ?? "") == (TheLabDataFields[FieldNumber].dbName.NullSafeUpperInvariant() ?? ""))
										{
											FieldNameIsValid = true;
											break;
										}
									}

									// Copy the section for any valid field except the current one
									insideRelevantSection = (FieldNumberFieldName ?? "") != (TheLabDataFields[CurrentFieldNumber].dbName.NullSafeUpperInvariant() ?? "") & FieldNameIsValid;
									// The header is written as it appeared in the source, trimmed
									// but with its original case and wording, so "Error checking"
									// headers stay as they were.
									if (insideRelevantSection)
									{
										writerDestination.WriteLine(SourceLine);
									}
								}
							}

							else if (insideRelevantSection)
							{
								writerDestination.WriteLine(SourceLine); // only copy lines of the sections being kept
							}
						}
					}
				}
			}

			// File.Move fails if the destination exists, so the old session file is deleted first.
			File.Delete(TemporaryFilesPath + TempFileValidEntriesSession);
			File.Move(TemporaryFilesPath + TempFileName, TemporaryFilesPath + TempFileValidEntriesSession);
		}

		#endregion

		#region "Configuration File: User codes for code lists"

		// Append the code list settings and user codes of a field to the session's valid entries file,
		// after removing any earlier section for that field.
		public static void SaveNewCodesToTempFile(ref int TheFieldNumber, ref DictionaryEntry[] TheGridUserCodes)
		{
			bool fileCheckResult = false;
			// The old file is filtered only if the session file already exists, removing any
			// earlier section for this field so the append below doesn't duplicate it.
			if (FileExists(TemporaryFilesPath, TempFileValidEntriesSession, true, ref fileCheckResult))
			{
				// Locals are needed because CopyValidEntryInfo takes its arguments by ref.
				string sourceFilePath = TemporaryFilesPath;
				string sourceFileName = TempFileValidEntriesSession;
				CopyValidEntryInfo(ref s_labDataFields, ref sourceFilePath, ref sourceFileName, ref TheFieldNumber);
			}

			var TheField = s_labDataFields[TheFieldNumber];

			// A section is written only if there is a list type, a dictionary file name, or at
			// least one user code (UBound above 0, since index 0 is unused). Otherwise the field
			// ends up with no section at all.
			if (!string.IsNullOrEmpty(TheField.CodeList.DictListType) || Information.UBound(TheGridUserCodes, 1) > 0 || !string.IsNullOrEmpty(TheField.CodeList.DictFileName))
			{
				using StreamWriter writerDestination = new(TemporaryFilesPath + TempFileValidEntriesSession, true);

				// The blank line keeps the new section apart from whatever the file already ends
				// with.
				writerDestination.WriteLine();
				// dbName keeps its own case here; CopyValidEntryInfo upper-cases headers before
				// comparing them, so this section is found again on the next save.
				writerDestination.WriteLine("[Code list: " + TheField.dbName + "]");
				writerDestination.WriteLine("List type = " + TheField.CodeList.DictListType);

				if (!string.IsNullOrEmpty(TheField.CodeList.DictFileName))
				{
					// Path and file name are stored joined as one "File =" value.
					writerDestination.WriteLine("File = " + TheField.CodeList.DictFilePath + TheField.CodeList.DictFileName);
					writerDestination.WriteLine("File format = " + TheField.CodeList.DictFileFormat);
					writerDestination.WriteLine("CALNEVIO code field = " + TheField.CodeList.DictFieldNameCalnevioCode);
					writerDestination.WriteLine("Description Field = " + TheField.CodeList.DictFieldNameDescription);
				}

				// User codes are read from index 1 through UBound inclusive, matching the check
				// above.
				for (int CodeNumber = 1, loopTo1 = Information.UBound(TheGridUserCodes, 1); CodeNumber <= loopTo1; CodeNumber++)
				{
					// Commas in the code or the description are replaced so that the line stays two columns
					var calnevioCode = TheGridUserCodes[CodeNumber].DictCalnevioCode.Replace(",", "|");
					var fullText = TheGridUserCodes[CodeNumber].DictFullText.Replace(",", "|");
					// Example: code "SA" with text "Staph, aureus" is written as "SA,Staph|
					// aureus", so the line splits into exactly two columns.
					var entryLine = string.Join(",", new[] { calnevioCode, fullText });
					writerDestination.WriteLine(entryLine);
				}
			}
		}

		#endregion

		#region "Fast translation for specific codes"

		/// <summary>
		/// Codes are compared case-sensitively, and null is treated as an empty string. Group codes
		/// in the first switch return at once; codes in the second switch and lookup results go
		/// through matchedOrganismCode. If nothing matches, the input code itself is returned.
		/// </summary>
		public static string MatchOrganismCodeQuick(string orgCode)
		{
			// First, perform quick matches for organism group codes
			var matchedOrganismCode = orgCode;
			switch (orgCode ?? "")
			{
				case "ALL":
					{
						return "All organisms";
					}

				case "EBC":
					{
						return "Enterobacterales";
					}

				case "NFR":
					{
						return "Non-fermenting gram negative rods";
					}

				case "STA":
					{
						return "Staphylococcus sp.";
					}

				case "SCN":
					{
						return "Staphylococcus, coagulase negative";
					}

				case "ENT":
					{
						return "Enterococcus sp.";
					}

				case "STR":
					{
						return "Streptococcus sp.";
					}

				case "SVI":
					{
						return "Streptococcus viridans";
					}

				case "COF":
					{
						return "Coryneform bacteria";
					}

				case "BS-":
					{
						return "Streptococcus, beta-hemolytic";
					}

				case "PS-":
					{
						return "Pseudomonas sp.";
					}

				case "HAE":
					{
						return "Haemophilus sp.";
					}

				case "KL-":
					{
						return "Klebsiella sp.";
					}

				default:
					{
						// These three group codes come from OrganismGroups members and are checked
						// only after the fixed codes; with no match, control falls through to the
						// second switch.
						if ((orgCode ?? "") == (OrganismGroups.Anaerobes.Code ?? ""))
						{
							return "Anaerobes";
						}
						else if ((orgCode ?? "") == (OrganismGroups.GramPositiveOrganisms.Code ?? ""))
						{
							return "Gram positive organisms";
						}
						else if ((orgCode ?? "") == (OrganismGroups.GramNegativeOrganisms.Code ?? ""))
						{
							return "Gram negative organisms";
						}

						break;
					}
			}

			// Second, perform quick matches for further grouping and organism codes, then look up the organism
			switch (orgCode ?? "")
			{
				case "AN+":
					{
						matchedOrganismCode = "Gram positive anaerobes";
						break;
					}

				case "AN-":
					{
						matchedOrganismCode = "Gram negative anaerobes";
						break;
					}

				case "ENB":
					{
						matchedOrganismCode = "Enterobacter sp.";
						break;
					}

				case "AC-":
					{
						matchedOrganismCode = "Acinetobacter sp.";
						break;
					}

				case "SAL":
					{
						matchedOrganismCode = "Salmonella sp.";
						break;
					}

				case "SHI":
					{
						matchedOrganismCode = "Shigella sp.";
						break;
					}

				case "CAM":
					{
						matchedOrganismCode = "Campylobacter sp.";
						break;
					}

				case "COR":
					{
						matchedOrganismCode = "Corynebacterium sp.";
						break;
					}

				case "BAC":
					{
						matchedOrganismCode = "Bacteroides sp.";
						break;
					}

				case "MAX":
					{
						matchedOrganismCode = "Mycobacterium avium complex";
						break;
					}

				case "MTX":
					{
						matchedOrganismCode = "Mycobacterium tuberculosis complex";
						break;
					}

				case "SGM":
					{
						matchedOrganismCode = "Other slow-growing Mycobacteria";
						break;
					}

				case "RGM":
					{
						matchedOrganismCode = "Rapidly-growing Mycobacteria";
						break;
					}

				// These lower-case codes match only in lower case; "SPN", for example, is not
				// matched here and goes to the default lookup.
				case "spn":
					{
						matchedOrganismCode = "Streptococcus pneumoniae";
						break;
					}

				case "eco":
					{
						matchedOrganismCode = "Escherichia coli";
						break;
					}

				case "kpn":
					{
						matchedOrganismCode = "Klebsiella pneumoniae";
						break;
					}

				case "ngo":
					{
						matchedOrganismCode = "Neisseria gonorrhoeae";
						break;
					}

				case "lmo":
					{
						matchedOrganismCode = "Listeria monocytogenes";
						break;
					}

				case "pae":
					{
						matchedOrganismCode = "Pseudomonas aeruginosa";
						break;
					}

				default:
					{
						// The organism is set to its default value and initialized before its code
						// is set, so the lookup starts from a known state.
						Organism anOrg = default;
						anOrg.Initialize();
						anOrg.Code = orgCode;
						// MatchOrganism takes the organism by ref and, on success, its Name is
						// used as the result; on failure the original code is kept.
						if (CodeLookup.MatchOrganism(ref anOrg, s_allOrganismsTable))
						{
							matchedOrganismCode = anOrg.Name;
						}

						break;
					}
			}

			return matchedOrganismCode;
		}

		#endregion

		#region "Full demo configuration dialog"

		#region "Routines to load code lists from externally-provided files (extended, standard, GLASS organisms; short, compound, GLASS spec. types)"

		/// <summary>
		/// Each loaded list is paired with the language it was loaded in, which starts as the
		/// translator's current language. Not every list field is readonly, so some lists can be
		/// replaced as a whole.
		/// </summary>
		private static readonly List<string> s_extendedOrganismList = new();
		private static string s_extendedOrganismListLanguage = DynamicTranslator.OrganismsLanguage;
		private static readonly List<string> s_standardOrganismList = new();
		private static string s_standardOrganismListLanguage = DynamicTranslator.OrganismsLanguage;
		private static readonly List<string> s_glassOrganismList = new();
		private static string s_glassOrganismsListLanguage = DynamicTranslator.OrganismsLanguage;
		private static List<string> s_shortSpecTypeList = new();
		private static string s_shortSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;
		private static List<string> s_standardSpecTypeList = new();
		private static string s_standardSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;
		private static List<string> s_glassSpecTypeList = new();
		private static string s_glassSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;

		#endregion

		#region
		/// <summary>
		/// Country list entries with the language they were loaded in, starting from the
		/// translator's current countries language.
		/// </summary>
		private static readonly List<Tuple<string, string, int>> s_internalCountryList = new();
		private static string s_countryListLanguage = DynamicTranslator.CountriesLanguage;
		#endregion

		#region User-code file creation

		/// <summary>
		/// Create a user code file with just a header row
		/// </summary>
		/// <param name="dictInfo"></param>
		public static void CreateUserCodeFile(DictionaryInfo dictInfo)
		{
			// An empty or null format is handled as "TEXT-COMMA" and written back to dictInfo as
			// that value.
			switch (dictInfo.DictFileFormat ?? "")
			{
				case "TEXT-COMMA":
				case "":
					{
						dictInfo.DictFileFormat = "TEXT-COMMA";
						// The second argument false means any existing file is overwritten, and
						// the encoding comes from Laboratory.CodeListCodePage.
						using (var TextFileWriter = new StreamWriter(dictInfo.DictFilePath + dictInfo.DictFileName, false, Encoding.GetEncoding(Laboratory.CodeListCodePage)))
						{
							TextFileWriter.WriteLine(String_Ext.ToLine(new[] { dictInfo.DictFieldNameCalnevioCode, dictInfo.DictFieldNameDescription }, ","));
						}

						break;
					}

				case "TEXT-TAB":
					{
						using (var TextFileWriter = new StreamWriter(dictInfo.DictFilePath + dictInfo.DictFileName, false, Encoding.GetEncoding(Laboratory.CodeListCodePage)))
						{
							// Same header row as the comma case, but with a tab between the two
							// field names.
							TextFileWriter.WriteLine(String_Ext.ToLine(new[] { dictInfo.DictFieldNameCalnevioCode, dictInfo.DictFieldNameDescription }, $"\t"));
						}

						break;
					}

				default:
					{
						string fileFormat = dictInfo.DictFileFormat ?? "";
						// For SQLite, the database file is created first, then a table named after
						// DictFieldName with a 20-character code column and a 100-character
						// description column. Formats matching neither SQLite nor dBASE create no
						// file.
						if (fileFormat == (DataFileFormats.SQLite ?? ""))
						{
							// Create SQLite table with required columns
							var columns = new List<KeyValuePair<string, DataManipulation.dBASE_Field>>()
							{
								new KeyValuePair<string, DataManipulation.dBASE_Field>(dictInfo.DictFieldNameCalnevioCode, new DataManipulation.dBASE_Field(typeof(string), 20L, 0L, 0L)),
								new KeyValuePair<string, DataManipulation.dBASE_Field>(dictInfo.DictFieldNameDescription, new DataManipulation.dBASE_Field(typeof(string), 100L, 0L, 0L))
							};
							SQLite_Database.CreateDatabase(dictInfo.DictFilePath + dictInfo.DictFileName);
							SQLite_Database.CreateSQLiteTableDef(dictInfo.DictFilePath + dictInfo.DictFileName, dictInfo.DictFieldName, columns);
						}
						else if (fileFormat == (DataFileFormats.dBASE ?? ""))
						{
							// Create dBASE table with required columns
							var columns = new List<KeyValuePair<string, DataManipulation.dBASE_Field>>()
							{
								new KeyValuePair<string, DataManipulation.dBASE_Field>("WHONETCODE", new DataManipulation.dBASE_Field(typeof(string), 20L, 0L, 0L)),
								new KeyValuePair<string, DataManipulation.dBASE_Field>("DESCRIPT1", new DataManipulation.dBASE_Field(typeof(string), 100L, 0L, 0L))
							};
							// The dBASE writer is created and disposed at once, leaving a file
							// with the fixed column names "WHONETCODE" and "DESCRIPT1" (not
							// dictInfo's field names) and no records, encoded with the OEM
							// encoding for the laboratory's country.
							using (var dbfWriter = new dBASE_Library.Writer(dictInfo.DictFilePath + dictInfo.DictFileName, columns, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Laboratory.CountryCode)))
							{
							}
						}

						break;
					}
			}
		}

		#endregion

		#region Routines for known code lists

		/// <summary>
		/// Known code lists get saved in case of multiple attempts to load the same files
		/// </summary>
		private static readonly Dictionary<string, Tuple<DictionaryEntry[], string[]>> s_knownCodeListsDictionary = new();

		#endregion

		#endregion
	}
}
