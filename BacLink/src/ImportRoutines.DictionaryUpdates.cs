/*
 * Appends single codes to a code dictionary and rewrites existing dictionary files into newer
 * layouts. SaveCodeToDictionary writes one entry in whichever text, SQLite or dBASE format the
 * dictionary is set to, and EscapeIdentifier guards the SQLite table and column names.
 * UpdateDictionaries picks a rewrite by the dictionary's field name. Ward files are first read
 * into entries and then written afresh, organism files can gain a flag column, and antibiotic
 * files have their code column joined with disk potency from the shared
 * s_antibioticDictionaryEntries array. The organism and antibiotic rewrites stream into a
 * temporary file that then replaces the original, and errors in all three rewrites are handed to
 * MainModule.SystemErrorHandler.
 */
using System;
using System.IO;
using Microsoft.VisualBasic;
using System.Data.SQLite;
using TorroTec.DataManipulation;
using static TorroTec.dBASE_Library;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        // Save the properties of a single item to the dictionary
        public static void SaveCodeToDictionary(ref TorroTec.DictionaryInfo TheDictionary, ref TorroTec.DictionaryInfoEntry TheDictionaryEntry)
        {
            // An entry with an empty or null local code is skipped without writing anything, in
            // every format.
            if (!string.IsNullOrEmpty(TheDictionaryEntry.DictLocalCode))
            {
                // A null format is treated as an empty string, so it matches a case only when that
                // constant is also null or empty. A format that matches no case writes nothing.
                switch (TheDictionary.DictFileFormat ?? "")
                {
                    case var @case when @case == (DictionaryFileFormats.Text_Tab ?? ""):
                    case var case1 when case1 == (DictionaryFileFormats.Text_Comma ?? ""):
                        {
                            // Build list of field values
                            var FieldValues = new System.Collections.Generic.List<string>();
                            int field;
                            // Column positions are 1-based and run up to DictNumFields, so the
                            // line always has exactly DictNumFields values. For example, with 4
                            // fields, local code at 1, description at 2 and code at 3, the values
                            // are local code, full text, code and an empty string.
                            var loopTo = TheDictionary.DictNumFields;
                            for (field = 1; field <= loopTo; field++)
                            {
                                int arg1 = field;
                                // The branches are checked in order, so if two configured column
                                // numbers are equal, only the first matching branch fills that
                                // column.
                                if (arg1 == TheDictionary.DictFieldNumLocalCode)
                                {
                                    FieldValues.Add(TheDictionaryEntry.DictLocalCode);
                                }
                                else if (arg1 == TheDictionary.DictFieldNumDescription)
                                {
                                    FieldValues.Add(TheDictionaryEntry.DictFullText);
                                }
                                else if (arg1 == TheDictionary.DictFieldNumCalnevioCode)
                                {
                                    // The field name is compared case-sensitively with the same
                                    // literal "ANTIBIOTIC" that UpdateDictionaries uses to pick
                                    // the antibiotic rewrite.
                                    if ((TheDictionary.DictFieldName ?? "") != "ANTIBIOTIC")
                                    {
                                        FieldValues.Add(TheDictionaryEntry.DictCalnevioCode);
                                    }
                                    else
                                    {
                                        // Antibiotic text dictionaries keep the potency appended
                                        // to the CALNEVIO code in one column instead of a separate
                                        // field.
                                        FieldValues.Add(TheDictionaryEntry.DictCalnevioCode + TheDictionaryEntry.DictCalnevioDiskPotency);
                                    }
                                }
                                else if (arg1 == TheDictionary.DictFieldNumCalnevioInstitutionCode)
                                {
                                    FieldValues.Add(TheDictionaryEntry.DictCalnevioInstitutionCode);
                                }
                                else if (arg1 == TheDictionary.DictFieldNumCalnevioDepartmentCode)
                                {
                                    FieldValues.Add(TheDictionaryEntry.DictCalnevioDepartmentCode);
                                }
                                else if (arg1 == TheDictionary.DictFieldNumCalnevioLocationType)
                                {
                                    FieldValues.Add(TheDictionaryEntry.DictCalnevioLocationType);
                                }
                                else if (arg1 == TheDictionary.DictFieldNumCalnevioSpecimenTypeNumber)
                                {
                                    FieldValues.Add(TheDictionaryEntry.DictCalnevioSpecimenNumber);
                                }
                                else if (arg1 == TheDictionary.DictFieldNumCalnevioOrganismFlag)
                                {
                                    FieldValues.Add(TheDictionaryEntry.DictCalnevioOrganismFlags);
                                }
                                else
                                {
                                    // Columns that have no configured role are still written as
                                    // empty values, which keeps the positions of the later columns
                                    // intact.
                                    FieldValues.Add(string.Empty);
                                }
                            }

                            // Write the line
                            string NewLine = TorroTec.String_Ext.ToLine(FieldValues, Microsoft.VisualBasic.CompilerServices.Conversions.ToString(TheDictionary.DictFieldDelimiter), false, "\"\"");
                            // Opening with append set to true adds the line to the end of an
                            // existing file, or creates the file if it is absent. The code page
                            // comes from the shared configuration, so it matches the encoding that
                            // the rewrite routines use.
                            var fileWriter = new StreamWriter(TheDictionary.DictFilePath + TheDictionary.DictFileName, true, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
                            try
                            {
                                fileWriter.WriteLine(NewLine);
                            }
                            finally
                            {
                                if (fileWriter != null)
                                    ((IDisposable)fileWriter).Dispose();
                            }

                            break;
                        }

                    // The SQLite path stores only the CALNEVIO code, the local code and the
                    // description. Institution, department, location type, specimen number and
                    // flags are not written in this format.
                    case var case2 when case2 == (DictionaryFileFormats.SQLite ?? ""):
                        {
                            // Add to SQLite database
                            using (var conn = new SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(TheDictionary.DictFilePath + TheDictionary.DictFileName, false)))
                            {
                                conn.Open();

                                // The table and column names cannot be passed as parameters, so
                                // they are put in brackets and escaped. The values go in as
                                // parameters. Because of INSERT OR IGNORE, a row that breaks a
                                // uniqueness constraint is skipped silently instead of raising an
                                // error.
                                using (var cmd = new SQLiteCommand($"INSERT OR IGNORE INTO [{EscapeIdentifier(TheDictionary.DictFieldName)}] ([{EscapeIdentifier(TheDictionary.DictFieldNameCalnevioCode)}], [{EscapeIdentifier(TheDictionary.DictFieldNameLocalCode)}], [{EscapeIdentifier(TheDictionary.DictFieldNameDescription)}]) VALUES (@calnevioCode, @localCode, @description)", conn))
                                {
                                    var paras = cmd.Parameters;
                                    paras.AddWithValue("@calnevioCode", TheDictionaryEntry.DictCalnevioCode);
                                    paras.AddWithValue("@localCode", TheDictionaryEntry.DictLocalCode);
                                    paras.AddWithValue("@description", TheDictionaryEntry.DictFullText);

                                    cmd.ExecuteNonQuery();
                                }
                            }

                            break;
                        }

                    // The dBASE path writes a fixed set of three fields, whatever the dictionary's
                    // configured column numbers are.
                    case var case3 when case3 == (DictionaryFileFormats.DBASE ?? ""):
                        {
                            // Append to dBASE database
                            var fieldDefs = new System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, TorroTec.DataManipulation.dBASE_Field>>();

                            // The code field is sized to the larger of the dictionary's maximum
                            // code length and the export field length. For example, 10 and 6 give
                            // a width of 10.
                            fieldDefs.Add(new System.Collections.Generic.KeyValuePair<string, TorroTec.DataManipulation.dBASE_Field>("WHONETCODE", new TorroTec.DataManipulation.dBASE_Field(typeof(string), Math.Max(TheDictionary.DictFieldNameCalnevioCodeMaxLength, Globals.BacLinkFields[TheDictionary.DictFieldNumber].ExportField.dbLength), 0L, 0L)));
                            fieldDefs.Add(new System.Collections.Generic.KeyValuePair<string, TorroTec.DataManipulation.dBASE_Field>("LOCALCODE", new TorroTec.DataManipulation.dBASE_Field(typeof(string), 100L, 0L, 0L)));
                            // DESCRPTION is spelled to fit the 10-character limit that dBASE
                            // places on field names. The same key must be used in fieldValues
                            // below.
                            fieldDefs.Add(new System.Collections.Generic.KeyValuePair<string, TorroTec.DataManipulation.dBASE_Field>("DESCRPTION", new TorroTec.DataManipulation.dBASE_Field(typeof(string), 100L, 0L, 0L)));

                            var fieldValues = new System.Collections.Generic.Dictionary<string, object>
                            {
                                { "WHONETCODE", TheDictionaryEntry.DictCalnevioCode },
                                { "LOCALCODE", TheDictionaryEntry.DictLocalCode },
                                { "DESCRPTION", TheDictionaryEntry.DictFullText }
                            };

                            // The file is written with the Windows OEM encoding for the configured
                            // country, not with the text-dictionary code page.
                            using (var dbf = new TorroTec.dBASE_Library.Writer(TheDictionary.DictFilePath + TheDictionary.DictFileName, fieldDefs, MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode)))
                            {
                                dbf.UpdateOrAppendRecord(true, fieldValues);
                            }

                            break;
                    }
                }
            }
        }

        // Escapes a bracketed SQLite identifier
        private static string EscapeIdentifier(string name)
        {
            // Doubling each closing bracket keeps it inside the bracketed name. For example, a]b
            // becomes a]]b and is written as [a]]b]. A null name becomes an empty string.
            return (name ?? "").Replace("]", "]]");
        }

        // Updates an antibiotic dictionary by inserting the contents of an existing 'mapping.txt' file and a new diskpotencies.csv file.
        public static void UpdateAntibioticDictionary(ref TorroTec.DictionaryInfo TheDictionary)
        {
            try
            {
                int Index;
                string SourceFileRecordString;
                bool HeaderLine;

                string TheDictionaryFilePath = TheDictionary.DictFilePath;
                string TheDictionaryFileName = TheDictionary.DictFileName;
                // BACLINK2026: wrapped in new SharedResourceLock object consumer because this is sharing a resource file read and/or written by both BacLink and Manager
                using (var lockHandle = TorroTec.SharedResourceLock.Acquire("folder", TorroTec.SharedResourceLock.NormalizePath(TheDictionaryFilePath), TorroTec.SharedResourceLock.SharedFileTimeout))
                {
                    // The read-only and hidden flags are passed by reference to FileExists and are
                    // not used afterwards.
                    bool FileExistsReadOnly = false;
                    bool FileExistsHidden = true;
                    // A missing file ends the method early. Returning from inside the using block
                    // still releases the shared lock.
                    if (!modDatabaseRoutines.FileExists(TheDictionaryFilePath, TheDictionaryFileName, ref FileExistsReadOnly, ref FileExistsHidden))
                    {
                        return;
                    }

                    string[] SourceFileFields = new string[1];
                    string[] TargetFileFields = new string[1];

                    int EntryNumber;
                    var dictSource = new StreamReader(TheDictionaryFilePath + TheDictionaryFileName, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
                    // The temporary file is named by appending "tmp" directly to the file name,
                    // with no dot. It is created fresh each time, because append is false.
                    var dictTarget = new StreamWriter(TheDictionaryFilePath + TheDictionaryFileName + "tmp", false, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
                    try
                    {
                        // The first record of the source file will contain the header
                        HeaderLine = true;
                        // EntryNumber counts only the data lines that are accepted, so the first
                        // accepted line reads s_antibioticDictionaryEntries[1]. That array must
                        // therefore hold the entries from index 1, in the same order as the file's
                        // valid data lines.
                        EntryNumber = 0;
                        while (!dictSource.EndOfStream)
                        {
                            SourceFileRecordString = dictSource.ReadLine();
                            if (HeaderLine)
                            {
                                // Special handling for the header line
                                HeaderLine = false;
                                int argStartPos = 0;
                                // The header is split on commas. Its upper bound becomes the
                                // expected field count for every data line below.
                                TorroTec.Misc.ParseDelimitedLine(SourceFileRecordString, ",", true, ref argStartPos, ref SourceFileFields, 0, true);
                                int loopTo = Information.UBound(SourceFileFields, 1);
                                // The loop starts at index 1, so element 0 of the parsed array is
                                // never written.
                                for (Index = 1; Index <= loopTo; Index++)
                                {
                                    // If the header field for CALNEVIO ANTIBIOTIC CODE is detected, change it to CALNEVIO5 ABX CODE
                                    if ((SourceFileFields[Index] ?? "") == "CALNEVIO ANTIBIOTIC CODE")
                                        SourceFileFields[Index] = "CALNEVIO5 ANTIBIOTIC CODE";
                                    // Header names are written back unquoted, so a header name
                                    // that contains a comma would split into two columns.
                                    dictTarget.Write(SourceFileFields[Index]);
                                    if (Index != Information.UBound(SourceFileFields, 1))
                                    {
                                        dictTarget.Write(",");
                                    }
                                    else
                                    {
                                        dictTarget.WriteLine();
                                    }
                                }
                            }
                            else
                            {
                                int argStartPos1 = 0;
                                TorroTec.Misc.ParseDelimitedLine(SourceFileRecordString, ",", true, ref argStartPos1, ref TargetFileFields, 0, true);
                                // Blank lines, and lines whose field count differs from the
                                // header's, are dropped from the output and do not advance
                                // EntryNumber, so they do not use up an entry.
                                if (!string.IsNullOrEmpty(Strings.Trim(SourceFileRecordString)) && Information.UBound(SourceFileFields, 1) == Information.UBound(TargetFileFields, 1))
                                {
                                    EntryNumber += 1;
                                    int loopTo1 = Information.UBound(TargetFileFields, 1);
                                    for (Index = 1; Index <= loopTo1; Index++)
                                    {
                                        // The code column position is taken from the global
                                        // antibiotic dictionary configuration, not from
                                        // TheDictionary.
                                        if (Index != Globals.BaclinkConfig.AntibioticDictionary.DictFieldNumCalnevioCode)
                                        {
                                            dictTarget.Write(TorroTec.String_Ext.Quote(TargetFileFields[Index], ",", false, "\"\""));
                                        }
                                        else
                                        {
                                            // The code and the short potency are joined into one
                                            // column, in the layout that SaveCodeToDictionary
                                            // writes for antibiotic text files. The potency is
                                            // passed by reference, so MakeShortPotency can change
                                            // the stored entry.
                                            dictTarget.Write(TorroTec.String_Ext.Quote(s_antibioticDictionaryEntries[EntryNumber].DictCalnevioCode + TorroTec.Misc.MakeShortPotency(ref s_antibioticDictionaryEntries[EntryNumber].DictCalnevioDiskPotency), ",", false, "\"\""));
                                        }
                                        // Comparing with the header's upper bound works here
                                        // because only lines with the same bound reach this loop.
                                        if (Index != Information.UBound(SourceFileFields, 1))
                                        {
                                            dictTarget.Write(",");
                                        }
                                        else
                                        {
                                            dictTarget.WriteLine();
                                        }
                                    }
                                }
                            }
                        }
                    }
                    finally
                    {
                        // Both streams are closed before the delete and move below, which need the
                        // files to be free.
                        if (dictTarget != null)
                            ((IDisposable)dictTarget).Dispose();
                        if (dictSource != null)
                            ((IDisposable)dictSource).Dispose();
                    }
                    // The original file is deleted and the temporary file is renamed in its place.
                    // If the method fails before this point, the original file stays unchanged.
                    File.Delete(TheDictionaryFilePath + TheDictionaryFileName);
                    File.Move(TheDictionaryFilePath + TheDictionaryFileName + "tmp", TheDictionaryFilePath + TheDictionaryFileName);
                }  // using SharedResourceLock
            }
            catch (Exception excep)
            {
                {
                    bool withBlock = false;
                    // The exception is handed to the shared error handler, and the method returns
                    // normally afterwards.
                    MainModule.SystemErrorHandler(excep, "UpdateAntibioticDictionary", ModuleName, false, ref withBlock);
                }

            }

        }

        // Updates an organism dictionary by inserting a compatible Organism Flags field value based on the existing Description field value
        public static void UpdateOrganismDictionary(ref TorroTec.DictionaryInfo TheDictionary)
        {
            int Index;
            string StandardFilePath = string.Empty;
            string StandardFileName = string.Empty;
            bool HeaderLine;
            var SourceFileFields = Array.Empty<string>();
            bool InsertOrganismFlagsField = false;
            string delimiter = string.Empty;
            try
            {
                StandardFilePath = TheDictionary.DictFilePath;
                StandardFileName = TheDictionary.DictFileName;
                bool FileExistsReadOnly = false;
                bool FileExistsHidden = true;
                // A missing file ends the method early, and the dictionary format is left
                // unchanged.
                if (!modDatabaseRoutines.FileExists(StandardFilePath, StandardFileName, ref FileExistsReadOnly, ref FileExistsHidden))
                {
                    return;
                }

                // Only the first line read is treated as the header. HeaderLine is cleared at the
                // end of each pass of the loop.
                HeaderLine = true;
                SourceFileFields = new string[1];
                // A DictFieldNumCalnevioOrganismFlag of 0 means the file has no flag column yet, so
                // one is inserted directly after the Description field.
                if (TheDictionary.DictFieldNumCalnevioOrganismFlag == 0)
                {
                    InsertOrganismFlagsField = true;
                }

                // The source is read with the configured code page, and the temporary ".tmp" file
                // is written with the same code page.
                var dictSource = new StreamReader(StandardFilePath + StandardFileName, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
                var dictTarget = new StreamWriter(StandardFilePath + StandardFileName + ".tmp", false, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
                try
                {
                    while (!dictSource.EndOfStream)
                    {
                        var SourceFileRecordString = dictSource.ReadLine();
                        // The input delimiter follows the dictionary's current format. The output
                        // is always written with tabs.
                        if ((TheDictionary.DictFileFormat ?? "") == (DictionaryFileFormats.Text_Comma ?? ""))
                        {
                            delimiter = ",";
                        }
                        else if ((TheDictionary.DictFileFormat ?? "") == (DictionaryFileFormats.Text_Tab ?? ""))
                        {
                            delimiter = "\t";
                        }

                        int argStartPos = 0;
                        // Each line, including a blank one, is parsed and written back, with the
                        // fields unquoted.
                        TorroTec.Misc.ParseDelimitedLine(SourceFileRecordString, delimiter, true, ref argStartPos, ref SourceFileFields, 0, true);
                        var loopTo1 = Information.UBound(SourceFileFields, 1);
                        for (Index = 1; Index <= loopTo1; Index++)
                        {
                            dictTarget.Write(SourceFileFields[Index]);
                            // The new column goes directly after the Description column. For
                            // example, a header Code,Name,WHONET with Description at 2 becomes
                            // Code, Name, CALNEVIO Organism Flag, WHONET, separated by tabs.
                            if (Index == TheDictionary.DictFieldNumDescription)
                            {
                                if (HeaderLine)
                                {
                                    if (InsertOrganismFlagsField)
                                    {
                                        dictTarget.Write("\t" + "CALNEVIO Organism Flag");
                                    }
                                }
                                else if (InsertOrganismFlagsField)
                                {
                                    // Data lines get an empty value in the inserted column, so
                                    // that they stay aligned with the header.
                                    dictTarget.Write("\t" + string.Empty);
                                }
                            }

                            if (Index != Information.UBound(SourceFileFields, 1))
                            {
                                dictTarget.Write("\t");
                            }
                            else
                            {
                                dictTarget.WriteLine();
                            }
                        }

                        HeaderLine = false;
                    }
                }
                finally
                {
                    if (dictTarget != null)
                        ((IDisposable)dictTarget).Dispose();
                    if (dictSource != null)
                        ((IDisposable)dictSource).Dispose();
                }

                // The original file is replaced by the rewritten file only after both streams are
                // closed.
                File.Delete(StandardFilePath + StandardFileName);
                File.Move(StandardFilePath + StandardFileName + ".tmp", StandardFilePath + StandardFileName);
                // Because the output is always tab-separated, the format is set to Text_Tab. This
                // change reaches the caller through the ref parameter.
                TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab;
            }
            catch (Exception excep)
            {
                {
                    bool withBlock1 = false;
                    MainModule.SystemErrorHandler(excep, "UpdateOrganismDictionary", ModuleName, false, ref withBlock1);
                }

            }
        }

        // Determines which kind of dictionary is to be updated and invokes the appropriate subroutine
        public static void UpdateDictionaries(ref TorroTec.DictionaryInfo TheDictionary)
        {
            // A field name that matches none of the three cases leaves the dictionary untouched.
            switch (TheDictionary.DictFieldName ?? "")
            {
                case var @case when @case == (TorroTec.CommonFields.Location.Ward ?? ""):
                    {
                        var NextFileID = 2;

                        // Read the file (dictionary) and close the file
                        string[] FileHeaderFields = Array.Empty<string>();
                        TorroTec.DictionaryInfoEntry[] TheDictionaryEntries = Array.Empty<TorroTec.DictionaryInfoEntry>();
                        int FieldListCount = 0;
                        bool UppercaseOverride = false;
                        bool UseProgressDisplay = true;
                        // The ward entries are loaded into memory first, because
                        // UpdateWardDictionary overwrites the same file. NextFileID is cast to the
                        // form mode that ImportCodesFromFile expects.
                        ImportCodesFromFile((CodeListDictionaryConfiguration.FormModes)NextFileID, ref TheDictionary, ref FileHeaderFields, ref TheDictionaryEntries, ref FieldListCount, ref UppercaseOverride, ref UseProgressDisplay);
                        UpdateWardDictionary(ref TheDictionary, ref TheDictionaryEntries);
                        break;
                    }

                case var case1 when case1 == (TorroTec.CommonFields.Microbiology.Organism ?? ""):
                    {
                        UpdateOrganismDictionary(ref TheDictionary);
                        break;
                    }

                // This literal must match the field name that SaveCodeToDictionary checks for
                // antibiotic dictionaries.
                case var case2 when case2 == "ANTIBIOTIC":
                    {
                        UpdateAntibioticDictionary(ref TheDictionary);
                        break;
                    }
            }
        }

        // Updates a ward dictionary by composing a new one from a file with only the local codes and description fields from a dBASE dictionary file
        public static void UpdateWardDictionary(ref TorroTec.DictionaryInfo TheDictionary, ref TorroTec.DictionaryInfoEntry[] TheDictionaryEntries)
        {
            try
            {
                int entryNumber;
                string delimiter;

                string TheDictionaryFilePath = TheDictionary.DictFilePath;
                string TheDictionaryFileName = TheDictionary.DictFileName;
                bool FileExistsReadOnly = false;
                bool FileExistsHidden = true;
                // A missing file ends the method early, so no new file is created.
                if (!modDatabaseRoutines.FileExists(TheDictionaryFilePath, TheDictionaryFileName, ref FileExistsReadOnly, ref FileExistsHidden))
                {
                    return;
                }

                delimiter = "\t";
                // The file is opened with append set to false, which truncates it. Only the
                // entries passed in survive, so the caller must read them from the file
                // beforehand.
                var dictTarget = new StreamWriter(TheDictionaryFilePath + TheDictionaryFileName, false, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
                try
                {
                    // A fixed six-column header, separated by tabs, replaces whatever header the
                    // file had before.
                    dictTarget.WriteLine("Local Location Code" + delimiter + "Local Location Name" + delimiter + "CALNEVIO Location Code" + delimiter + "CALNEVIO Institution Code" + delimiter + "CALNEVIO Department Code" + delimiter + "CALNEVIO Location Type");
                    var loopTo = Information.UBound(TheDictionaryEntries, 1);
                    // Entries are written from index 1 up to the array's upper bound, so element 0
                    // is never written.
                    for (entryNumber = 1; entryNumber <= loopTo; entryNumber++)
                    {
                        ref var argDictionaryEntry = ref TheDictionaryEntries[entryNumber];
                        // An empty institution code is filled with the lowercased laboratory code.
                        // Because the array is passed by ref, the caller's array is updated too.
                        if (string.IsNullOrEmpty(argDictionaryEntry.DictCalnevioInstitutionCode))
                            TheDictionaryEntries[entryNumber].DictCalnevioInstitutionCode = modDatabaseRoutines.SmartLowerCase(Globals.BaclinkConfig.LaboratoryCode);
                        // Each value is quoted as needed for the tab delimiter. The columns are
                        // written in the same order as the header: local code, name, CALNEVIO
                        // code, institution, department and location type.
                        dictTarget.Write(TorroTec.String_Ext.Quote(TheDictionaryEntries[entryNumber].DictLocalCode, delimiter, false, "\"\"") + delimiter + TorroTec.String_Ext.Quote(TheDictionaryEntries[entryNumber].DictFullText, delimiter, false, "\"\"") + delimiter);
                        dictTarget.Write(TorroTec.String_Ext.Quote(TheDictionaryEntries[entryNumber].DictCalnevioCode, delimiter, false, "\"\"") + delimiter + TorroTec.String_Ext.Quote(TheDictionaryEntries[entryNumber].DictCalnevioInstitutionCode, delimiter, false, "\"\"") + delimiter);
                        dictTarget.WriteLine(TorroTec.String_Ext.Quote(TheDictionaryEntries[entryNumber].DictCalnevioDepartmentCode, delimiter, false, "\"\"") + delimiter + TorroTec.String_Ext.Quote(TheDictionaryEntries[entryNumber].DictCalnevioLocationType, delimiter, false, "\"\""));
                    }
                }
                finally
                {
                    if (dictTarget != null)
                        ((IDisposable)dictTarget).Dispose();
                }
                // The column count of the global location dictionary is set to match the six
                // columns just written, not the count in TheDictionary.
                Globals.BaclinkConfig.LocationDictionary.DictNumFields = 6;
            }
            catch (Exception excep)
            {
                {
                    bool withBlock = false;
                    // If an error occurs during writing, the file may already be truncated or
                    // partly written, because this routine writes straight into the original file.
                    MainModule.SystemErrorHandler(excep, "UpdateWardDictionary", ModuleName, false, ref withBlock);
                }

            }
        }
    }
}
