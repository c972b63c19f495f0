/*
 * Creates, locates and records the code lists and code dictionaries that belong to export fields,
 * and keeps the temporary valid-entries file in step with them. CreateUserCodeFile settles a file
 * path and name, asking the user when none is set. It then either copies a template in through
 * BaseDictionaryFileExists and CopyFile or writes an empty text, dBASE or SQLite file, sets the
 * column positions and stores the result in Globals.BaclinkConfig. RetrieveUserCodes reads
 * bracketed sections of "key = value" settings and comma-separated entries into
 * Globals.BacLinkFields. SaveUserCodesToTempFile first strips the field's old section through
 * CopyUserCodeTempFile, then appends a new one in the layout RetrieveUserCodes parses.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.DataManipulation;
using TorroTec.TorroTec_Resources;
namespace BacLink;

internal static class CodeFileLibrary
{
	/// <summary>
	/// Passed to MainModule.SystemErrorHandler so that errors name this class.
	/// </summary>
	private const string ModuleName = "CodeFileLibrary";

	public const string CodeDict_EmptyTemplate = "CodeDict_EmptyTemplate.txt";

	/// <summary>
	/// Looks for a ready-made dictionary to copy into DictFilePath under DictFileName, and returns
	/// true only when the copy is then found there. It tries three sources in order: a file of the
	/// same name in the machine folder, DictFileNameBase plus the text extension in the machine
	/// folder, and that base file in DictFilePath itself. Every folder string is joined to a file
	/// name by plain concatenation, so it must already end with a separator. Each FileExists call
	/// gets its own flags because they are passed by reference, and showMessages set to true lets
	/// FileExists report what it finds.
	/// </summary>
	public static bool BaseDictionaryFileExists(ref DictionaryInfo TheDictionary)
	{
		string dictFilePath = TheDictionary.DictFilePath;
		string dictFileName = TheDictionary.DictFileName;
		string applicationMachinePath = Globals.ApplicationMachinePath;
		string InputPath = MainModule.UsePath(ref applicationMachinePath);
		bool pathIsValid = false;
		bool showMessages = true;
		if (modDatabaseRoutines.FileExists(InputPath, dictFileName, ref pathIsValid, ref showMessages))
		{
			CopyFile(InputPath, dictFileName, dictFilePath, dictFileName);
			bool copiedPathIsValid = false;
			bool copiedShowMessages = true;
			return modDatabaseRoutines.FileExists(dictFilePath, dictFileName, ref copiedPathIsValid, ref copiedShowMessages);
		}
		// Without a base name the two remaining lookups have nothing to search for, so the method
		// gives up here.
		string dictFileNameBase = TheDictionary.DictFileNameBase;
		if (string.IsNullOrEmpty(dictFileNameBase))
		{
			return false;
		}
		bool basePathIsValid = false;
		bool baseShowMessages = true;
		if (modDatabaseRoutines.FileExists(InputPath, dictFileNameBase + FileExtensions.Text, ref basePathIsValid, ref baseShowMessages))
		{
			CopyFile(InputPath, dictFileNameBase + FileExtensions.Text, dictFilePath, dictFileName);
			bool copiedPathIsValid = false;
			bool copiedShowMessages = true;
			return modDatabaseRoutines.FileExists(dictFilePath, dictFileName, ref copiedPathIsValid, ref copiedShowMessages);
		}
		bool localPathIsValid = false;
		bool localShowMessages = true;
		if (modDatabaseRoutines.FileExists(dictFilePath, dictFileNameBase + FileExtensions.Text, ref localPathIsValid, ref localShowMessages))
		{
			CopyFile(dictFilePath, dictFileNameBase + FileExtensions.Text, dictFilePath, dictFileName);
			bool copiedPathIsValid = false;
			bool copiedShowMessages = true;
			return modDatabaseRoutines.FileExists(dictFilePath, dictFileName, ref copiedPathIsValid, ref copiedShowMessages);
		}
		return false;
	}

	/// <summary>
	/// Replaces outputPath + outputFileName with a copy of the input file. The folder lock is held
	/// across both the delete and the copy, so other holders of the same lock never see the gap
	/// between them. File.Copy is called without overwrite, which is why any existing target is
	/// deleted first. Exceptions are not caught here and reach the caller.
	/// </summary>
	private static void CopyFile(string inputPath, string inputFileName, string outputPath, string outputFileName)
	{
		using (SharedResourceLock.Acquire("folder", SharedResourceLock.NormalizePath(outputPath), SharedResourceLock.SharedFileTimeout))
		{
			if (File.Exists(outputPath + outputFileName))
			{
				File.Delete(outputPath + outputFileName);
			}
			File.Copy(inputPath + inputFileName, outputPath + outputFileName);
		}
	}

	/// <summary>
	/// Returns true when a dictionary file is in place and recorded, and false when the user
	/// declines or cancels, the path is invalid, or ReplaceFile refuses. The local result works as
	/// an abort flag: once it is set, the later checks still run, but the method returns false
	/// before any file is written. text and text2 hold the working file name and folder until they
	/// are written back to TheDictionary.
	/// </summary>
	public static bool CreateUserCodeFile(ref DictionaryInfo TheDictionary, ref CodeListDictionaryConfiguration.FormModes CodeListOrDictionary, Encoding fileEncoding)
	{
		bool result = false;
		bool baseFileExists = false;
		bool pathIsValid = false;
		result = false;
		string text = TheDictionary.DictFileName;
		string text2 = TheDictionary.DictFilePath;
		// With no file name yet, the four built-in fields get a name built from the field and the
		// lowercased laboratory code. Every other field takes its name, folder and format from
		// MainModule.GetDefaultCodeFileName.
		if (string.IsNullOrEmpty(text))
		{
			switch (TheDictionary.DictFieldName ?? "")
			{
			case "ANTIBIOTIC":
				text = "CodeDict_Antibiotic_" + modDatabaseRoutines.SmartLowerCase(Globals.BaclinkConfig.LaboratoryCode);
				break;
			default:
			{
				if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Location.Ward ?? ""))
				{
					text = "CodeDict_Location_" + modDatabaseRoutines.SmartLowerCase(Globals.BaclinkConfig.LaboratoryCode);
					break;
				}
				if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""))
				{
					text = "CodeDict_Specimen_" + modDatabaseRoutines.SmartLowerCase(Globals.BaclinkConfig.LaboratoryCode);
					break;
				}
				if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
				{
					text = "CodeDict_Organism_" + modDatabaseRoutines.SmartLowerCase(Globals.BaclinkConfig.LaboratoryCode);
					break;
				}
				MainModule.GetDefaultCodeFileName(ref TheDictionary.DictFieldName, CodeListOrDictionary, ref TheDictionary.DictFileFormat, ref text2, ref text);
				break;
			}
			}
			if (MessageBox.Show(TorroTec.TorroTec_Resources.Resources.NoDictionaryHasBeenDefinedYet + "\r\n\r\n" + TorroTec.TorroTec_Resources.Resources.DoYouWantToCreateANewDictionary, TorroTec.TorroTec_Resources.Resources.CodeDictionary, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				using (SaveFileDialog saveFileDialog = new SaveFileDialog())
				{
					saveFileDialog.AddExtension = true;
					saveFileDialog.InitialDirectory = text2;
					saveFileDialog.FileName = text;
					saveFileDialog.Filter = string.Format("{0}|*.txt|{1}|*.DBF", TorroTec.TorroTec_Resources.Resources.TextFiles, TorroTec.TorroTec_Resources.Resources.dBASEFiles);
					// Only the extension offered by default changes with the format; the filter
					// still lists both text and dBASE files.
					if ((TheDictionary.DictFileFormat ?? "") == (DictionaryFileFormats.DBASE ?? ""))
					{
						saveFileDialog.DefaultExt = "DBF";
					}
					else
					{
						saveFileDialog.DefaultExt = "txt";
					}
					if (saveFileDialog.ShowDialog() == DialogResult.OK)
					{
						string FULLPATH = saveFileDialog.FileName;
						string ApplicationPath = Globals.ApplicationPath;
						// Splits the chosen full path back into folder and file name.
						// ApplicationPath is passed by reference, and its new value is stored back
						// into the global.
						modDatabaseRoutines.ExtractFileNamePath(ref FULLPATH, ref text2, ref text, ref ApplicationPath);
						Globals.ApplicationPath = ApplicationPath;
					}
					else
					{
						result = true;
					}
				}
			}
			else
			{
				result = true;
			}
		}
		// In batch mode no message boxes may appear, so FileExists is told to stay silent.
		bool showMessages = !Globals.BatchMode;
		if (modDatabaseRoutines.FileExists(text2, text, ref pathIsValid, ref showMessages))
		{
			// An existing file is handed to FileHelper.ReplaceFile, and a false answer aborts the
			// creation.
			if (!FileHelper.ReplaceFile(text2, text, true))
			{
				result = true;
			}
		}
		else if (!pathIsValid)
		{
			string arg = text2 + text + "\r\n\r\n";
			arg += TorroTec.TorroTec_Resources.Resources.ThisIsNotAValidFileName;
			if (!Globals.BatchMode)
			{
				Interaction.MsgBox(arg, MsgBoxStyle.OkOnly);
			}
			result = true;
		}
		else
		{
			// The dictionary must carry the chosen path and name before BaseDictionaryFileExists
			// runs, because that method copies into exactly this location.
			TheDictionary.DictFilePath = text2;
			TheDictionary.DictFileName = text;
			baseFileExists = BaseDictionaryFileExists(ref TheDictionary);
		}
		if (result)
		{
			return false;
		}
		TheDictionary.DictFilePath = text2;
		TheDictionary.DictFileName = text;
		// No template was copied, so an empty file is built here. Its format defaults to
		// tab-separated text in both list and dictionary mode.
		if (!baseFileExists)
		{
			if (string.IsNullOrEmpty(TheDictionary.DictFileFormat))
			{
				switch (CodeListOrDictionary)
				{
				case CodeListDictionaryConfiguration.FormModes.CodeList:
					TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab;
					TheDictionary.DictFieldDelimiter = "\t".First();
					break;
				case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
					TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab;
					TheDictionary.DictFieldDelimiter = "\t".First();
					break;
				}
			}
			string fileFormat = TheDictionary.DictFileFormat ?? "";
			// An empty format can still reach this point when the mode is neither list nor
			// dictionary. Every text case other than tab ends up as comma-separated.
			if (fileFormat == (DictionaryFileFormats.Text_Comma ?? "") || fileFormat == (DictionaryFileFormats.Text_Tab ?? "") || fileFormat == "")
			{
				if ((TheDictionary.DictFileFormat ?? "") == (DictionaryFileFormats.Text_Tab ?? ""))
				{
					TheDictionary.DictFieldDelimiter = "\t".First();
				}
				else
				{
					TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Comma;
					TheDictionary.DictFieldDelimiter = Conversions.ToChar(",");
				}
				// The column order of each header must match the DictFieldNum positions set below.
				// For example, in a location file without NHSN the CALNEVIO code is column 3.
				string[] array = Array.Empty<string>();
				// A field outside the four built-in ones gets two headers in list mode and three
				// in dictionary mode, taken from the dictionary's own field names. In any other
				// mode the array stays empty.
				switch (TheDictionary.DictFieldName ?? "")
				{
				case "ANTIBIOTIC":
					array = new string[3] { "CALNEVIO5 Antibiotic Code", "Local Antibiotic Code", "Antibiotic Name" };
					break;
				default:
				{
					if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Location.Ward ?? ""))
					{
						if (Globals.BaclinkConfig.NhsnLaboratory)
						{
							// The two NHSN columns sit at positions 3 and 4 and push the CALNEVIO
							// columns to 5 through 8.
							array = new string[8] { "Local Location Code", "Local Location Name", "NHSN Location Code", "Send to NHSN?", "CALNEVIO Location Code", "CALNEVIO Institution Code", "CALNEVIO Department Code", "CALNEVIO Location Type" };
							break;
						}
						array = new string[6] { "Local Location Code", "Local Location Name", "CALNEVIO Location Code", "CALNEVIO Institution Code", "CALNEVIO Department Code", "CALNEVIO Location Type" };
						break;
					}
					if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""))
					{
						array = new string[4] { "CALNEVIO Specimen Code", "CALNEVIO Specimen Number", "Local Specimen Code", "Specimen Name" };
						break;
					}
					if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
					{
						array = new string[4] { "CALNEVIO Organism Code", "Local Organism Code", "Organism Name", "CALNEVIO Organism Flag" };
						break;
					}
					switch (CodeListOrDictionary)
					{
					case CodeListDictionaryConfiguration.FormModes.CodeList:
						array = new string[2] { TheDictionary.DictFieldNameCalnevioCode, TheDictionary.DictFieldNameDescription };
						break;
					case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
						array = new string[3] { TheDictionary.DictFieldNameCalnevioCode, TheDictionary.DictFieldNameLocalCode, TheDictionary.DictFieldNameDescription };
						break;
					}
					break;
				}
				}
				using StreamWriter streamWriter = new StreamWriter(TheDictionary.DictFilePath + TheDictionary.DictFileName, append: false, fileEncoding);
				// The new text file holds only this header line, joined with the chosen delimiter.
				streamWriter.WriteLine(array.ToLine(Conversions.ToString(TheDictionary.DictFieldDelimiter), false, "\"\""));
			}
			else if (fileFormat == (DictionaryFileFormats.DBASE ?? ""))
			{
				// The code column is as wide as the larger of the configured maximum and the
				// export field's dbLength; for example, 10 and 20 give a width of 20. The
				// local-code and description columns are always 100 characters wide.
				List<KeyValuePair<string, dBASE_Field>> list = new List<KeyValuePair<string, dBASE_Field>>();
				switch (CodeListOrDictionary)
				{
				case CodeListDictionaryConfiguration.FormModes.CodeList:
					list.Add(new KeyValuePair<string, dBASE_Field>("WHONETCODE", new dBASE_Field(typeof(string), Math.Max(TheDictionary.DictFieldNameCalnevioCodeMaxLength, Globals.BacLinkFields[TheDictionary.DictFieldNumber].ExportField.dbLength), 0L, 0L)));
					list.Add(new KeyValuePair<string, dBASE_Field>("DESCRPTION", new dBASE_Field(typeof(string), 100L, 0L, 0L)));
					break;
				case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
					list.Add(new KeyValuePair<string, dBASE_Field>("WHONETCODE", new dBASE_Field(typeof(string), Math.Max(TheDictionary.DictFieldNameCalnevioCodeMaxLength, Globals.BacLinkFields[TheDictionary.DictFieldNumber].ExportField.dbLength), 0L, 0L)));
					list.Add(new KeyValuePair<string, dBASE_Field>("LOCALCODE", new dBASE_Field(typeof(string), 100L, 0L, 0L)));
					list.Add(new KeyValuePair<string, dBASE_Field>("DESCRPTION", new dBASE_Field(typeof(string), 100L, 0L, 0L)));
					break;
				}
				using TorroTec.dBASE_Library.Writer writer = new TorroTec.dBASE_Library.Writer(TheDictionary.DictFilePath + TheDictionary.DictFileName, list, MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode));
			}
			else if (fileFormat == (DictionaryFileFormats.SQLite ?? ""))
			{
				// The database file is created first. A table named after the export field's
				// dbName is then defined, with columns named after the dictionary's field names.
				// Unlike the dBASE layout, the code column uses the configured maximum length
				// alone.
				SQLite_Database.CreateDatabase(TheDictionary.DictFilePath + TheDictionary.DictFileName);
				List<KeyValuePair<string, dBASE_Field>> list = new List<KeyValuePair<string, dBASE_Field>>();
				switch (CodeListOrDictionary)
				{
				case CodeListDictionaryConfiguration.FormModes.CodeList:
					list.Add(new KeyValuePair<string, dBASE_Field>(TheDictionary.DictFieldNameCalnevioCode, new dBASE_Field(typeof(string), TheDictionary.DictFieldNameCalnevioCodeMaxLength, 0L, 0L)));
					list.Add(new KeyValuePair<string, dBASE_Field>(TheDictionary.DictFieldNameDescription, new dBASE_Field(typeof(string), 100L, 0L, 0L)));
					break;
				case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
					list.Add(new KeyValuePair<string, dBASE_Field>(TheDictionary.DictFieldNameCalnevioCode, new dBASE_Field(typeof(string), TheDictionary.DictFieldNameCalnevioCodeMaxLength, 0L, 0L)));
					list.Add(new KeyValuePair<string, dBASE_Field>(TheDictionary.DictFieldNameLocalCode, new dBASE_Field(typeof(string), 100L, 0L, 0L)));
					list.Add(new KeyValuePair<string, dBASE_Field>(TheDictionary.DictFieldNameDescription, new dBASE_Field(typeof(string), 100L, 0L, 0L)));
					break;
				}
				SQLite_Database.CreateSQLiteTableDef(TheDictionary.DictFilePath + TheDictionary.DictFileName, Globals.BacLinkFields[TheDictionary.DictFieldNumber].ExportField.dbName, list);
			}
			// Column numbers below start at 1, and they are set whatever the file format is.
			// Without NHSN, a location file has local code 1, description 2, code 3, institution
			// 4, department 5 and type 6, which matches the six headers above. When a template was
			// copied, none of this runs and the dictionary keeps the positions it already had.
			TheDictionary.DictFieldNumCalnevioCode = 1;
			switch (TheDictionary.DictFieldName ?? "")
			{
			case "ANTIBIOTIC":
				TheDictionary.DictNumFields = 3;
				TheDictionary.DictFieldNumLocalCode = 2;
				TheDictionary.DictFieldNumDescription = 3;
				break;
			default:
				if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Location.Ward ?? ""))
				{
					if (!Globals.BaclinkConfig.NhsnLaboratory)
					{
						TheDictionary.DictNumFields = 6;
						TheDictionary.DictFieldNumLocalCode = 1;
						TheDictionary.DictFieldNumDescription = 2;
						TheDictionary.DictFieldNumNhsnLocationCode = 0;
						TheDictionary.DictFieldNumNhsnLocationSave = 0;
						TheDictionary.DictFieldNumCalnevioCode = 3;
						TheDictionary.DictFieldNumCalnevioInstitutionCode = 4;
						TheDictionary.DictFieldNumCalnevioDepartmentCode = 5;
						TheDictionary.DictFieldNumCalnevioLocationType = 6;
						TheDictionary.DictFieldDelimiter = "\t".First();
					}
					else
					{
						TheDictionary.DictNumFields = 8;
						TheDictionary.DictFieldNumLocalCode = 1;
						TheDictionary.DictFieldNumDescription = 2;
						TheDictionary.DictFieldNumNhsnLocationCode = 3;
						TheDictionary.DictFieldNumNhsnLocationSave = 4;
						TheDictionary.DictFieldNumCalnevioCode = 5;
						TheDictionary.DictFieldNumCalnevioInstitutionCode = 6;
						TheDictionary.DictFieldNumCalnevioDepartmentCode = 7;
						TheDictionary.DictFieldNumCalnevioLocationType = 8;
						TheDictionary.DictFieldDelimiter = "\t".First();
					}
					break;
				}
				if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""))
				{
					TheDictionary.DictNumFields = 4;
					// Specimen files carry the CALNEVIO specimen number in column 2.
					TheDictionary.DictFieldNumCalnevioSpecimenTypeNumber = 2;
					TheDictionary.DictFieldNumLocalCode = 3;
					TheDictionary.DictFieldNumDescription = 4;
					break;
				}
				if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
				{
					// Organism files have four columns, but only the local code and description
					// get positions here; the code keeps position 1 from above.
					TheDictionary.DictNumFields = 4;
					TheDictionary.DictFieldNumLocalCode = 2;
					TheDictionary.DictFieldNumDescription = 3;
					break;
				}
				switch (CodeListOrDictionary)
				{
				case CodeListDictionaryConfiguration.FormModes.CodeList:
					TheDictionary.DictNumFields = 2;
					TheDictionary.DictFieldNumCalnevioCode = 1;
					TheDictionary.DictFieldNumDescription = 2;
					break;
				case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
					TheDictionary.DictNumFields = 3;
					TheDictionary.DictFieldNumCalnevioCode = 1;
					TheDictionary.DictFieldNumLocalCode = 2;
					TheDictionary.DictFieldNumDescription = 3;
					break;
				}
				break;
			}
		}
		// Only the four built-in fields are published to a dedicated slot in the global
		// configuration; other fields are returned only through the ref parameter.
		switch (TheDictionary.DictFieldName ?? "")
		{
		case "ANTIBIOTIC":
			Globals.BaclinkConfig.AntibioticDictionary = TheDictionary;
			break;
		default:
			if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Location.Ward ?? ""))
			{
				Globals.BaclinkConfig.LocationDictionary = TheDictionary;
			}
			else if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""))
			{
				Globals.BaclinkConfig.SpecimenDictionary = TheDictionary;
			}
			else if ((TheDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
			{
				Globals.BaclinkConfig.OrganismDictionary = TheDictionary;
			}
			break;
		}
		// The configuration file is saved at once unless the configuration status is
		// "CONFIGURATION".
		if (Globals.ConfigurationStatus != "CONFIGURATION")
		{
			BacLinkConfigurationLibrary.SaveConfigurationFile(Globals.BaclinkConfig, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, Globals.TemporaryFilesPath + Globals.ValidEntriesTempFile);
		}
		return true;
	}

	/// <summary>
	/// Fills the field's CodeList or CodeDictionary entry in Globals.BacLinkFields, and optionally
	/// TheUserCodes, from the matching section of the configuration file. A missing file returns
	/// silently and leaves TheUserCodes untouched. Any exception goes to the system error handler.
	/// In that case the global entry is not updated, and TheUserCodes may hold a partial list.
	/// </summary>
	public static void RetrieveUserCodes(int TheFieldNumber, CodeListDictionaryConfiguration.FormModes TheCodeListType, ref string ConfigFilePath, ref string ConfigFileName, ref DictionaryInfoEntry[] TheUserCodes, ref bool TheImportCodes, ref bool IfCodeConfiguration)
	{
		string listType = string.Empty;
		string filePath = string.Empty;
		string fileName = string.Empty;
		string fileFormat = string.Empty;
		string calnevioCodeField = string.Empty;
		string localCodeField = string.Empty;
		string descriptionField = string.Empty;
		string[] importedLines = Array.Empty<string>();
		DictionaryInfo ThisDictionary = default(DictionaryInfo);
		try
		{
			bool pathIsValid = true;
			bool showMessages = false;
			if (!modDatabaseRoutines.FileExists(ConfigFilePath, ConfigFileName, ref pathIsValid, ref showMessages))
			{
				return;
			}
			switch (TheCodeListType)
			{
			case CodeListDictionaryConfiguration.FormModes.CodeList:
				ThisDictionary = Globals.BacLinkFields[TheFieldNumber].ExportField.CodeList;
				break;
			case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
				ThisDictionary = Globals.BacLinkFields[TheFieldNumber].ExportField.CodeDictionary;
				break;
			}
			// TheUserCodes is reset to a single unused element at index 0. Each entry is appended
			// by first incrementing num and then resizing to num + 1, so after two entries the
			// array has length 3 and the entries are at 1 and 2.
			TheUserCodes = new DictionaryInfoEntry[1];
			int num = 0;
			int delimiterCount = 0;
			bool inFieldSection = false;
			using (StreamReader streamReader = new StreamReader(ConfigFilePath + ConfigFileName))
			{
				while (!streamReader.EndOfStream)
				{
					string text = streamReader.ReadLine().Trim();
					// A bracketed line starts a new section, and a line is read as part of this
					// field only while inFieldSection is true. Headers are matched in upper case,
					// and "ERROR CHECKING" is accepted in place of "CODE LIST".
					if ((Strings.Left(text, 1) ?? "") == "[")
					{
						string text3 = Strings.UCase(text);
						text3 = text3.Replace("ERROR CHECKING", "CODE LIST");
						CodeListDictionaryConfiguration.FormModes sectionType;
						if (Strings.InStr(text3, "[CODE LIST:") == 1)
						{
							sectionType = CodeListDictionaryConfiguration.FormModes.CodeList;
						}
						else if (Strings.InStr(text3, "[CODE DICTIONARY:") == 1)
						{
							sectionType = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
						}
						else
						{
							sectionType = CodeListDictionaryConfiguration.FormModes.NotSet;
						}
						if (sectionType == TheCodeListType)
						{
							string text5 = Strings.UCase(Strings.Mid(text3, Strings.InStr(text3, ":") + 1));
							// The field name is the text between the first colon and the last
							// character, which is assumed to be the closing bracket. After
							// trimming, it must equal the export field's dbName.
							inFieldSection = (Strings.Trim(Strings.Left(text5, Strings.Len(text5) - 1)) ?? "") == (Globals.BacLinkFields[TheFieldNumber].ExportField.dbName ?? "");
						}
						else
						{
							inFieldSection = false;
						}
					}
					else if (inFieldSection)
					{
						string[] values = new string[1];
						// delimiterCount is used as the number of fields, and the fields are read
						// from index 1. One field means a "key = value" setting, two a code-list
						// entry and three a dictionary entry; any other count is ignored.
						Misc.ParseDelimitedLine(text, ",", true, ref delimiterCount, ref values, 0, true);
						switch (delimiterCount)
						{
						case 1:
						{
							int num2 = Strings.InStr(text, "=");
							if (num2 == 0)
							{
								break;
							}
							// Alternative key names are mapped to one set of names, so "Valid
							// entry file", for example, is handled as "FILE".
							string key = Strings.UCase(Strings.Trim(Strings.Left(text, num2 - 1))).Replace("VALID ENTRY METHOD", "LIST TYPE").Replace("VALID ENTRY FILE", "FILE").Replace("VALID CODE FIELD", "CALNEVIO CODE FIELD").Replace("VALID TEXT FIELD", "DESCRIPTION FIELD");
							string value = Strings.Trim(Strings.Mid(text, num2 + 1));
							switch (key ?? "")
							{
							case "LIST TYPE":
							case "DICTIONARY TYPE":
								// Any list type other than empty, TABLE or FILE is stored as
								// empty.
								switch (Strings.UCase(value) ?? "")
								{
								case "":
								case "TABLE":
								case "FILE":
									listType = Strings.UCase(value);
									break;
								default:
									listType = string.Empty;
									break;
								}
								break;
							case "FILE":
							{
								string fullPath = value;
								string path = Globals.ApplicationCodePath;
								// The FILE setting is split into folder and name.
								// ApplicationCodePath is passed by reference, and its new value is
								// stored back into the global.
								modDatabaseRoutines.ExtractFileNamePath(ref fullPath, ref filePath, ref fileName, ref path);
								Globals.ApplicationCodePath = path;
								break;
							}
							case "FILE FORMAT":
								fileFormat = Strings.UCase(value);
								break;
							case "CODE FIELD":
							case "CALNEVIO CODE FIELD":
								calnevioCodeField = value;
								break;
							case "ORIGINAL CODE FIELD":
								localCodeField = value;
								break;
							case "DESCRIPTION FIELD":
								descriptionField = value;
								break;
							}
							break;
						}
						case 2:
							// The entries are kept only when TheImportCodes is set and either the
							// list type is TABLE or IfCodeConfiguration is set. The
							// non-short-circuit & binds before &&, so the mode check and
							// TheImportCodes are combined first.
							if ((TheCodeListType == CodeListDictionaryConfiguration.FormModes.CodeList) & TheImportCodes && ((listType == "TABLE") | IfCodeConfiguration))
							{
								num++;
								Array.Resize(ref TheUserCodes, num + 1);
								TheUserCodes[num].DictCalnevioCode = values[1];
								TheUserCodes[num].DictFullText = values[2];
							}
							break;
						case 3:
							if ((TheCodeListType == CodeListDictionaryConfiguration.FormModes.CodeDictionary) & TheImportCodes && ((listType == "TABLE") | IfCodeConfiguration))
							{
								num++;
								Array.Resize(ref TheUserCodes, num + 1);
								TheUserCodes[num].DictCalnevioCode = values[1];
								TheUserCodes[num].DictLocalCode = values[2];
								TheUserCodes[num].DictFullText = values[3];
							}
							break;
						}
					}
				}
			}
			string dbName = Globals.BacLinkFields[TheFieldNumber].ExportField.dbName ?? "";
			// For these two fields the description column is always CODEX_SPAN under a Spanish
			// message culture and CODEX_DESC otherwise, whatever the file said.
			if (dbName == "FOOD_TYPE" || dbName == "TYPE_ORIG")
			{
				if (Properties.Settings.Default.MessagesCultureCode == "es")
				{
					descriptionField = "CODEX_SPAN";
				}
				else
				{
					descriptionField = "CODEX_DESC";
				}
			}
			ThisDictionary.DictFieldNumber = TheFieldNumber;
			ThisDictionary.DictFieldName = Globals.BacLinkFields[TheFieldNumber].ExportField.dbName;
			ThisDictionary.DictListType = listType;
			ThisDictionary.DictFilePath = filePath;
			ThisDictionary.DictFileName = fileName;
			ThisDictionary.DictFileFormat = fileFormat;
			ThisDictionary.DictFieldNameCalnevioCode = calnevioCodeField;
			ThisDictionary.DictFieldNameLocalCode = localCodeField;
			ThisDictionary.DictFieldNameDescription = descriptionField;
			// For a FILE list, the codes come from the external file rather than from inline
			// entries. This needs a file name and a code field, happens only when importing, and
			// never in configuration mode.
			if ((!string.IsNullOrEmpty(fileName) && !string.IsNullOrEmpty(calnevioCodeField) && listType == "FILE") & TheImportCodes && !IfCodeConfiguration)
			{
				int CountCodes = 0;
				bool ImportAsIsNotChecked = false;
				bool IfBacLinkDictionaryRoutines = false;
				ImportRoutines.ImportCodesFromFile(TheCodeListType, ref ThisDictionary, ref importedLines, ref TheUserCodes, ref CountCodes, ref ImportAsIsNotChecked, ref IfBacLinkDictionaryRoutines);
			}
			switch (TheCodeListType)
			{
			case CodeListDictionaryConfiguration.FormModes.CodeList:
				Globals.BacLinkFields[TheFieldNumber].ExportField.CodeList = ThisDictionary;
				break;
			case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
				Globals.BacLinkFields[TheFieldNumber].ExportField.CodeDictionary = ThisDictionary;
				break;
			}
		}
		catch (Exception e)
		{
			bool handled = false;
			MainModule.SystemErrorHandler(e, "RetrieveUserCodes", ModuleName, false, ref handled);
		}
	}

	/// <summary>
	/// Replaces this field's section in the temporary valid-entries file. Any existing copy is
	/// first rewritten without the old section, and a new section is then appended in the layout
	/// that RetrieveUserCodes reads back. The section name is LCase "list" or "dictionary"; this is
	/// harmless because the readers compare headers in upper case.
	/// </summary>
	public static void SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes TheCodeListType, Type_ImportExportFields[] fields, string fieldName, DictionaryInfo listOrDictionary, DictionaryInfoEntry[] TheUserCodes)
	{
		DictionaryInfo DICTIONARY = default(DictionaryInfo);
		bool pathIsValid = true;
		bool showMessages = false;
		if (modDatabaseRoutines.FileExists(Globals.TemporaryFilesPath, Globals.ValidEntriesTempFile, ref pathIsValid, ref showMessages))
		{
			string fileName = Globals.ValidEntriesTempFile;
			CopyUserCodeTempFile(TheCodeListType, Globals.TemporaryFilesPath, fileName, fields, fieldName);
		}
		string fileFormat = DictionaryFileFormats.Text_Tab;
		MainModule.GetDefaultCodeFileName(ref fieldName, TheCodeListType, ref fileFormat, ref DICTIONARY.DictFilePath, ref DICTIONARY.DictFileName);
		DICTIONARY.DictFileFormat = DictionaryFileFormats.Text_Tab;
		DICTIONARY.DictFieldNameLocalCode = "Local code";
		DICTIONARY.DictFieldNameCalnevioCode = "CALNEVIO code";
		DICTIONARY.DictFieldNameDescription = "Description";
		string text = string.Empty;
		switch (TheCodeListType)
		{
		case CodeListDictionaryConfiguration.FormModes.CodeList:
			text = "List";
			break;
		case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
			text = "Dictionary";
			break;
		}
		string dictListType = listOrDictionary.DictListType;
		// A section is written only if a list type is set, a file name is set, or there is at
		// least one entry, which means UBound is above 0 since index 0 is unused.
		if (!string.IsNullOrEmpty(dictListType) || !string.IsNullOrEmpty(listOrDictionary.DictFileName) || Information.UBound(TheUserCodes, 1) != 0)
		{
			using StreamWriter streamWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.ValidEntriesTempFile, append: true);
			streamWriter.WriteLine();
			streamWriter.WriteLine("[Code " + Strings.LCase(text) + ": " + fieldName + "]");
			// This produces "List type" or "Dictionary type", which RetrieveUserCodes accepts as
			// the keys LIST TYPE and DICTIONARY TYPE.
			streamWriter.WriteLine(text + " type = " + dictListType);
			if (!string.IsNullOrEmpty(listOrDictionary.DictFileName))
			{
				streamWriter.WriteLine("File = " + listOrDictionary.DictFilePath + listOrDictionary.DictFileName);
				streamWriter.WriteLine("File format = " + listOrDictionary.DictFileFormat);
				if (TheCodeListType == CodeListDictionaryConfiguration.FormModes.CodeDictionary && !string.IsNullOrEmpty(listOrDictionary.DictFieldNameLocalCode))
				{
					// "Original code field" is written for dictionaries only, because code lists
					// have no local-code column.
					streamWriter.WriteLine("Original code field = " + listOrDictionary.DictFieldNameLocalCode);
				}
				if (!string.IsNullOrEmpty(listOrDictionary.DictFieldNameCalnevioCode))
				{
					streamWriter.WriteLine("CALNEVIO Code field = " + listOrDictionary.DictFieldNameCalnevioCode);
				}
				if (!string.IsNullOrEmpty(listOrDictionary.DictFieldNameDescription))
				{
					streamWriter.WriteLine("Description field = " + listOrDictionary.DictFieldNameDescription);
				}
			}
			// Entries start at index 1 to match the one-based array that RetrieveUserCodes builds.
			// Each is written as a comma-separated line of two or three values.
			int num = Information.UBound(TheUserCodes);
			for (int i = 1; i <= num; i++)
			{
				switch (TheCodeListType)
				{
				case CodeListDictionaryConfiguration.FormModes.CodeList:
					streamWriter.WriteLine(new string[2] { TheUserCodes[i].DictCalnevioCode, TheUserCodes[i].DictFullText }.ToLine(Conversions.ToString(','), false, "\"\""));
					break;
				case CodeListDictionaryConfiguration.FormModes.CodeDictionary:
					streamWriter.WriteLine(new string[3] { TheUserCodes[i].DictCalnevioCode, TheUserCodes[i].DictLocalCode, TheUserCodes[i].DictFullText }.ToLine(Conversions.ToString(','), false, "\"\""));
					break;
				}
			}
			// The trailing blank line ends the section; CopyUserCodeTempFile stops copying a
			// section at the first blank line.
			streamWriter.WriteLine();
		}
	}

	/// <summary>
	/// Rewrites the file through a GUID-named file in the same folder and then swaps it in by
	/// deleting the original and moving the new file. A code section is copied only if its field
	/// name matches the dbName of a field at index 1 or above. It must also differ from the section
	/// being saved, by name or by type. For example, when saving the list for WARD, "[Code list:
	/// WARD]" is dropped and "[Code dictionary: WARD]" is kept. Headers are uppercased before
	/// comparison, so fieldName excludes a section only when it is given in upper case.
	/// </summary>
	private static void CopyUserCodeTempFile(CodeListDictionaryConfiguration.FormModes theCodeListType, string sourceFilePath, string sourceFileName, Type_ImportExportFields[] fields, string fieldName)
	{
		bool flag = false;
		try
		{
			string text = Guid.NewGuid().ToString();
			// The file is both read and written in the configured dictionary code page.
			using (StreamReader streamReader = new StreamReader(sourceFilePath + sourceFileName, Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage)))
			{
				using StreamWriter streamWriter = new StreamWriter(sourceFilePath + text, append: false, Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
				while (!streamReader.EndOfStream)
				{
					string text3 = streamReader.ReadLine().Trim();
					if (!string.IsNullOrEmpty(text3))
					{
						if (text3.StartsWith("["))
						{
							string header = text3.ToUpperInvariant().Replace("ERROR CHECKING", "CODE LIST");
							CodeListDictionaryConfiguration.FormModes formModes;
							if (header.StartsWith("[CODE LIST:"))
							{
								formModes = CodeListDictionaryConfiguration.FormModes.CodeList;
							}
							else if (header.StartsWith("[CODE DICTIONARY:"))
							{
								formModes = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
							}
							else
							{
								formModes = CodeListDictionaryConfiguration.FormModes.NotSet;
							}
							if (formModes != CodeListDictionaryConfiguration.FormModes.NotSet)
							{
								string text5 = Strings.Mid(header, Strings.InStr(header, ":") + 1);
								text5 = Strings.Trim(Strings.Left(text5, Strings.Len(text5) - 1));
								bool fieldFound = false;
								int num = Information.UBound(fields, 1);
								for (int i = 1; i <= num; i++)
								{
									if ((text5 ?? "") == (Strings.UCase(fields[i].ExportField.dbName) ?? ""))
									{
										fieldFound = true;
										break;
									}
								}
								flag = ((text5 ?? "") != (fieldName ?? "") || theCodeListType != formModes) & fieldFound;
								if (flag)
								{
									// A blank line is written before each copied header so that
									// sections stay separated. Blank lines from the source are
									// never copied.
									streamWriter.WriteLine();
									streamWriter.WriteLine(text3);
								}
							}
						}
						else if (flag)
						{
							streamWriter.WriteLine(text3);
						}
					}
					else if (flag)
					{
						// A blank line ends the current copied section, so later lines are skipped
						// until another matching header appears.
						flag = false;
					}
				}
			}
			File.Delete(sourceFilePath + sourceFileName);
			File.Move(sourceFilePath + text, sourceFilePath + sourceFileName);
		}
		catch
		{
			bool handled = false;
			// On failure the error number and description are passed on, and the original file is
			// deleted only if the copy loop has finished.
			MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "CopyUserCodeTempFile", ModuleName, false, ref handled);
		}
	}
}
