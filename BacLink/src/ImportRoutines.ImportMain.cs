/*
 * Runs one whole conversion of a laboratory data file into an export file. It resets the shared
 * static state of ImportRoutines, checks the configuration and both file paths, loads the user and
 * master code dictionaries, prepares a table in a SQLite session database, reads the input through
 * ImportReadFile, and then copies that table to the output unless the run was cancelled.
 * Cancellation is carried by Globals.UserCancelConversion and Globals.SystemCancelConversion,
 * dialogs appear only outside Globals.BatchMode, and progress goes out through the
 * ConversionMessage events. The finally block runs on every exit: it saves codes taken from master
 * dictionaries, logs unmatched codes and writes the new-code file, with a copy beside the output.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;
using ExcelDataReader;
using System.Collections.Generic;
using System.Data;
using System.Text.RegularExpressions;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        public static Tuple<bool, long> ImportMain(ref string TheInputFilePath,
                                                   ref string TheInputFileName,
                                                   ref string TheInputTableName,
                                                   ref DateTime TheInputStartDate,
                                                   ref DateTime TheInputEndDate,
                                                   ref string TheOutputFilePath,
                                                   ref string TheOutputFileName,
                                                   Form formInstance)
        {
            // Result flag, set in the finally block to true when any field has at least one
            // unmatched code past the unused slot 0. It only reaches the caller through the final
            // return; the early returns inside try have already fixed their value as (false, 0),
            // so the finally assignment does not change what they return.
            bool ImportMain = default;
            int Counter;
            int SubCounter;
            string TheErrorMessage = string.Empty;
            bool TheResult = false;
            string TheQUARIVANCode = string.Empty;
            bool FileDoesNotExist = false;
            var TheOutputFields = new DataField[0];
            string TheExportAntibioticTest = string.Empty;
            bool AntibioticDictionaryModifiedDuringSession = false;
            string[] BacLinkPathFileName = new string[0];
            string TheNewMasterAntibioticDictionary;
            bool overrideUserCancellation = false;

            try
            {
                // All per-conversion static state is reset before any check can return, because
                // the finally block and later calls read these shared fields whichever way the run
                // ends.
                Globals.ConversionProgressLoadCompleted = false;
                s_conversionSampleDataTable = SampleIsolateDisplay.CreateSampleDataTable();
                s_conversionSampleAntibioticDataTable = SampleIsolateDisplay.CreateSampleAntibioticDataTable();
                s_importedIsolateCount = 0;
                // A fresh GUID marks this conversion, so data recorded under it is kept apart from
                // earlier runs in the same process.
                Globals.CurrentConversionID = Guid.NewGuid();
                ImportRoutines.s_prilaLiaDataYearOverride = string.Empty;
                ImportRoutines.s_prilaLiaDataRepresentativenessOverride = string.Empty;
                ImportRoutines.s_prilaLiaSurveillanceProgramOverride = string.Empty;

                #region Check for missing configuration settings and correct

                // Both cancel flags start clear. Later phases, and the final copy condition,
                // decide what to do by reading them.
                Globals.SystemCancelConversion = false;
                Globals.UserCancelConversion = false;
                // The previous run's unmatched and master-dictionary codes are forgotten first, so a
                // run that stops early does not log or save them again in the finally block.
                s_unmatchedCodesAllFields = Array.Empty<string[]>();
                //The following arrays are dynamically sized as data is loaded
                s_newSpecimensFromMasterDictionary = new DictionaryInfoEntry[1];
                s_newOrganismsFromMasterDictionary = new DictionaryInfoEntry[1];
                s_newAntibioticsFromMasterDictionary = new DictionaryInfoEntry[1];
                // These two flags are filled in by the configuration reader. The "IMPORT" option
                // is passed so the reader knows the call comes from an import.
                bool AutosaveMasterAntibioticDictionary = false;
                bool AutosaveAntibioticDictionary = false;
                string saveOption = "IMPORT"; // Import = do not save, save to AntibioticDictionary
                if (!ReadBaclinkConfigurationFile(ref AutosaveMasterAntibioticDictionary, ref AutosaveAntibioticDictionary, saveOption))
                {
                    // In batch mode no message box is shown; the run just flags a system
                    // cancellation and returns.
                    if (!Globals.BatchMode)
                    {
                        MessageBox.Show(TorroTec_Resources.Resources.ConfigurationProblem, TorroTec_Resources.Resources.ConfigurationFile, MessageBoxButtons.OK);
                    }
                    Globals.SystemCancelConversion = true;
                    return new Tuple<bool, long>(false, 0);
                }

                // The prompt is shown whether or not batch mode is on. An empty answer returns
                // (false, 0) without setting SystemCancelConversion.
                if (string.IsNullOrWhiteSpace(Globals.BaclinkConfig.CountryCode))
                {
                    // The trimmed answer is padded with three spaces, cut to three characters and
                    // upper-cased. For example "ab" becomes "AB " and "abcd" becomes "ABC".
                    Globals.BaclinkConfig.CountryCode = Interaction.InputBox(Resources.WhatIsYourCountryCode, Resources.CountryCode).Trim();
                    if (string.IsNullOrWhiteSpace(Globals.BaclinkConfig.CountryCode)) return new Tuple<bool, long>(false, 0);
                    else
                        Globals.BaclinkConfig.CountryCode = (Strings.Left(Globals.BaclinkConfig.CountryCode + Strings.Space(3), 3)).ToUpperInvariant();
                }

                // Same rule as the country code: a blank answer ends the run, otherwise the code
                // is padded or truncated to exactly three upper-case characters.
                if (string.IsNullOrWhiteSpace(Globals.BaclinkConfig.LaboratoryCode))
                {
                    Globals.BaclinkConfig.LaboratoryCode = Interaction.InputBox(Resources.WhatIsYourLabCode, Resources.LaboratoryCode).Trim();
                    if (string.IsNullOrWhiteSpace(Globals.BaclinkConfig.LaboratoryCode)) return new Tuple<bool, long>(false, 0);
                    else
                        Globals.BaclinkConfig.LaboratoryCode = (Strings.Left(Globals.BaclinkConfig.LaboratoryCode + Strings.Space(3), 3)).ToUpperInvariant();
                }

                #endregion

                //Create a global copy of the criteria
                s_importCriteria = new Criteria[Information.UBound(Globals.Criteria, 1) + 1];
                // UBound + 1 is the array length, so every criterion, slot 0 included, is copied
                // into s_importCriteria before the age limits are taken from it.
                Globals.Criteria.CopyTo(s_importCriteria, 0);

                // The arrays are sized again below, once the field count is known.
                s_unmatchedCodesAllFieldsNumberOfIsolates = new int[Information.UBound(s_unmatchedCodesAllFields, 1) + 1][];

                //Get absolute age criteria, if specified
                CalculateStartEndAge(s_importCriteria, Globals.BacLinkFields, ref s_ageStartValue, ref s_ageEndValue);

                //Size the data arrays to accommodate all of the BacLink data fields + antibiotic field and antibiotic result
                //These must be set to the correct size before any data is loaded
                s_unmatchedCodesAllFields = new string[Information.UBound(Globals.BacLinkFields, 1) + 2 + 1][];
                // The outer arrays get one slot per BacLink field plus two extra slots. With a
                // field UBound of 40 the length is 43: slots 41 and 42 hold antibiotic codes and
                // antibiotic results, and slot 0 is not read by the loops below. The four arrays
                // are indexed in parallel.
                s_unmatchedCodesAllFieldsNumberOfIsolates = new int[Information.UBound(s_unmatchedCodesAllFields, 1) + 1][];
                s_unmatchedCodesAllFieldsPatientNumbers = new string[Information.UBound(s_unmatchedCodesAllFields, 1) + 1][];
                s_unmatchedCodesAllFieldsSpecimenNumbers = new string[Information.UBound(s_unmatchedCodesAllFields, 1) + 1][];

                #region Validate Input File

                bool InputFileExistsDummy = false;
                // FileExists returns false both for a missing file and for an unusable name.
                // FileDoesNotExist tells the two apart, and the message is chosen from it.
                if (!modDatabaseRoutines.FileExists(TheInputFilePath, TheInputFileName, ref FileDoesNotExist, ref InputFileExistsDummy))
                {
                    TheErrorMessage = Resources.OriginalDataFile + " = ";
                    TheErrorMessage = TheErrorMessage + TheInputFilePath + TheInputFileName + "\r" + "\r";
                    if (!Globals.BatchMode)
                    {
                        if (FileDoesNotExist)
                        {
                            TheErrorMessage += Resources.TheFileWasNotFound;
                        }
                        else
                        {
                            TheErrorMessage += Resources.ThisIsNotAValidFileName;
                        }
                        MessageBox.Show(TheErrorMessage);
                    }

                    Globals.SystemCancelConversion = true;
                    return new Tuple<bool, long>(false, 0);
                }

                // The file-name metadata is read only for the PrilaLia export formats, and only
                // when the name matches the pattern.
                if (BacLinkInputFileFormats.PrilaLia_Exports.Contains(Globals.BaclinkConfig.ImportFile.FileFormat))
                {
                    // PrilaLia file names carry mandatory metadata, for example
                    // "ABC_2020_PILOTNAT_FOODPH_x". Splitting on '_' gives the year at [1],
                    // representativeness at [2] and the surveillance program at [3]. These values
                    // override the file contents. They are reset above so that values from an
                    // earlier run do not carry over.
                    if (Regex.IsMatch(TheInputFileName, "^[A-Z]{3}_\\d{4}_(PILOTLOC|PILOTNAT|SYSTEMATIC)_(ANIMPH|AQUAPH|FOODPH|ANIMAH|AQUAAH)_", RegexOptions.IgnoreCase))
                    {
                        // The pattern needs three underscore-separated parts after the country
                        // prefix and a trailing underscore, so indices 1 to 3 always exist.
                        // Because matching ignores case, the stored values keep the file name's
                        // case, for example "pilotnat".
                        string[] PrilaLiaFileNameMandatoryFields = TheInputFileName.Split('_');
                        ImportRoutines.s_prilaLiaDataYearOverride = PrilaLiaFileNameMandatoryFields[1];
                        ImportRoutines.s_prilaLiaDataRepresentativenessOverride = PrilaLiaFileNameMandatoryFields[2];
                        ImportRoutines.s_prilaLiaSurveillanceProgramOverride = PrilaLiaFileNameMandatoryFields[3];
                    }
                }

                bool FileExistsDummy = false;
                // When the output already exists, ReplaceFile asks the user only in interactive
                // mode. If it fails or is refused, the conversion stops before any dictionary is
                // read.
                if (modDatabaseRoutines.FileExists(TheOutputFilePath, TheOutputFileName, ref FileDoesNotExist, ref FileExistsDummy))
                {
                    if (!FileHelper.ReplaceFile(TheOutputFilePath, TheOutputFileName, !Globals.BatchMode))
                    {
                        Globals.SystemCancelConversion = true;
                        return new Tuple<bool, long>(false, 0);
                    }
                }
                else if (!(FileDoesNotExist))
                {
                    TheErrorMessage = Resources.NewDataFile + " = ";
                    TheErrorMessage = TheErrorMessage + TheOutputFilePath + TheOutputFileName + "\r" + "\r";
                    TheErrorMessage += Resources.ThisIsNotAValidFileName;
                    if (!Globals.BatchMode)
                        Interaction.MsgBox(TheErrorMessage, MsgBoxStyle.OkOnly);

                    Globals.SystemCancelConversion = true;
                    return new Tuple<bool, long>(false, 0);
                }

                #endregion

                // The log file is created only after both the input and the output paths have
                // passed their checks.
                CodeLogging.CreateBacLinkLogFile();

                #region Read Dictionaries

                // Progress text is sent only in interactive mode; each dictionary file name is
                // announced just before it is read.
                if (!Globals.BatchMode) ConversionMessage?.Invoke(TorroTec_Resources.Resources.ReadingCodeDictionaries);

                int MaxDictionaryEntries;
                bool DictionaryFlag;
                bool DictionaryModified;

                //Location Dictionary (BacLink User)
                if (!Globals.BatchMode)
                    ConversionMessage?.Invoke(Globals.BaclinkConfig.LocationDictionary.DictFileName);

                //One FormMode is used here - Conversion
                MaxDictionaryEntries = 100000;
                // The maximum, the flag and the modified marker are passed by ref and may be
                // changed by the call, so they are reset before every dictionary load.
                DictionaryFlag = false;
                DictionaryModified = false;
                ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.ConversionCode, ref Globals.BaclinkConfig.LocationDictionary,
                                    ref BacLinkPathFileName, ref s_wardDictionaryEntries, ref MaxDictionaryEntries,
                                    ref DictionaryFlag, ref DictionaryModified);

                //Specimen Dictionary (BacLink User)
                if (!Globals.BatchMode)
                    ConversionMessage?.Invoke(Globals.BaclinkConfig.SpecimenDictionary.DictFileName);

                //One FormMode is used here - Conversion
                MaxDictionaryEntries = 100000;
                DictionaryFlag = false;
                DictionaryModified = false;
                ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.ConversionCode, ref Globals.BaclinkConfig.SpecimenDictionary,
                                    ref BacLinkPathFileName, ref s_specimenDictionaryEntries, ref MaxDictionaryEntries, ref DictionaryFlag, ref DictionaryModified);

                //Organism Dictionary (BacLink User)
                if (!Globals.BatchMode)
                    ConversionMessage?.Invoke(Globals.BaclinkConfig.OrganismDictionary.DictFileName);

                //One FormMode is used here - Conversion
                MaxDictionaryEntries = g_NumOrgMax;
                // The organism dictionaries use their own limit, g_NumOrgMax, instead of the
                // 100000 used for the others.
                DictionaryFlag = false;
                DictionaryModified = false;
                ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.ConversionCode, ref Globals.BaclinkConfig.OrganismDictionary,
                                    ref BacLinkPathFileName, ref s_organismDictionaryEntries, ref MaxDictionaryEntries, ref DictionaryFlag, ref DictionaryModified);

                // Both the user and the master antibiotic dictionaries are skipped when the
                // configuration turns antibiotic dictionaries off.
                if (Globals.BaclinkConfig.UseAntibioticDictionary)
                {
                    //Antibiotic Dictionary (BacLink User)
                    if (!Globals.BatchMode)
                        ConversionMessage?.Invoke(Globals.BaclinkConfig.AntibioticDictionary.DictFileName);

                    //One FormMode is used here - Conversion
                    MaxDictionaryEntries = 100000;
                    DictionaryFlag = false;
                    ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.ConversionCode, ref Globals.BaclinkConfig.AntibioticDictionary,
                                                ref BacLinkPathFileName, ref s_antibioticDictionaryEntries, ref MaxDictionaryEntries, ref DictionaryFlag,
                                                ref AntibioticDictionaryModifiedDuringSession);

                    // If loading changed the dictionary, it is updated and then read a second
                    // time, so s_antibioticDictionaryEntries matches the updated file.
                    if (AntibioticDictionaryModifiedDuringSession)
                    {
                        //Repeat the import so that all of the codes are included in the antibiotic dictionary 
                        UpdateAntibioticDictionary(ref Globals.BaclinkConfig.AntibioticDictionary);
                        MaxDictionaryEntries = 100000;
                        DictionaryFlag = false;
                        ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.ConversionCode, ref Globals.BaclinkConfig.AntibioticDictionary,
                                            ref BacLinkPathFileName, ref s_antibioticDictionaryEntries, ref MaxDictionaryEntries, ref DictionaryFlag, ref AntibioticDictionaryModifiedDuringSession);
                    }
                }

                //Master Dictionaries (only read if the file exists)

                //Specimen Dictionary (BacLink Master)
                //Specimen codes cannot be in use in more than one group, meaning that this is a read - replace activity, not a read - merge

                s_masterSpecimenDictionaryEntries = new DictionaryInfoEntry[1];
                // Each master array is reset to a single unused slot, so a master file that does
                // not exist leaves an empty list and not the entries of an earlier run.
                s_masterOrganismDictionaryEntries = new DictionaryInfoEntry[1];
                s_masterAntibioticDictionaryEntries = new DictionaryInfoEntry[1];
                // The master lookups are built again from this conversion's master dictionaries
                // (a cleared lookup was never built again).
                MasterAntibioticLookup = MasterOrganismLookup = MasterSpecimenTypeLookup = null;

                // The master dictionaries are optional and are looked for by fixed names under
                // Globals.ApplicationMachinePath.
                if (File.Exists(Globals.ApplicationMachinePath + "CodeDict_Specimen_Master.txt"))
                {
                    if (!Globals.BatchMode) ConversionMessage?.Invoke("CodeDict_Specimen_Master.txt");
                    // A new DictionaryInfo is built each run, pointing the global master specimen
                    // dictionary at the fixed file.
                    Globals.MasterSpecimenDictionary = new DictionaryInfo { DictFieldName = CommonFields.Specimen.SpecimenType, DictFilePath = Globals.ApplicationMachinePath, DictFileName = "CodeDict_Specimen_Master.txt" };

                    //One FormMode is used here - Conversion
                    MaxDictionaryEntries = 100000;
                    DictionaryFlag = false;
                    DictionaryModified = false;
                    ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.ConversionCode, ref Globals.MasterSpecimenDictionary,
                                        ref BacLinkPathFileName, ref s_masterSpecimenDictionaryEntries, ref MaxDictionaryEntries, ref DictionaryFlag, ref DictionaryModified);
                }

                //Organism Dictionary (BacLink Master)
                //Adds any organism codes not in use in the current organism dictionary

                if (File.Exists(Globals.ApplicationMachinePath + "CodeDict_Organism_Master.txt"))
                {
                    if (!Globals.BatchMode) ConversionMessage?.Invoke("CodeDict_Organism_Master.txt");
                    Globals.MasterOrganismDictionary = new DictionaryInfo { DictFieldName = CommonFields.Microbiology.Organism, DictFilePath = Globals.ApplicationMachinePath, DictFileName = "CodeDict_Organism_Master.txt" };

                    //One FormMode is used here - Conversion
                    MaxDictionaryEntries = g_NumOrgMax;
                    DictionaryFlag = false;
                    DictionaryModified = false;
                    ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.ConversionCode, ref Globals.MasterOrganismDictionary,
                                        ref BacLinkPathFileName, ref s_masterOrganismDictionaryEntries, ref MaxDictionaryEntries,
                                        ref DictionaryFlag, ref DictionaryModified);

                    // Merge our master dictionary with any Calnevio codes not present
                    var masterCodeSet = new List<DictionaryInfoEntry>();
                    // The whole array is added, slot 0 included, so the master file's entries keep
                    // their indices and slot 0 is still the unused slot at the start of the merged
                    // array.
                    masterCodeSet.AddRange(s_masterOrganismDictionaryEntries);
                    // Skip(1) leaves out slot 0 of the CALNEVIO organism list. Each organism name
                    // serves as both local code and full text, so data that uses CALNEVIO names
                    // directly still matches. Entries from the master file come first in the list.
                    masterCodeSet.AddRange(Globals.CalnevioOrganisms.Skip(1).Select(o => new DictionaryInfoEntry
                    {
                        DictCalnevioCode = o.CalnevioOrganismCode,
                        DictLocalCode = o.CalnevioOrganismName,
                        DictFullText = o.CalnevioOrganismName,
                        DictCalnevioOrganismType = o.CalnevioOrganismType,
                        DictCalnevioOrganismFlags = string.Empty
                    }));

                    // The merged list is written back as an array, so later lookups see the master
                    // file codes followed by every CALNEVIO organism name.
                    s_masterOrganismDictionaryEntries = masterCodeSet.ToArray();
                }

                //Antibiotic Dictionary (BacLink Master)
                //Adds any antibiotic codes not in use in the current antibiotic dictionary

                if (Globals.BaclinkConfig.UseAntibioticDictionary)
                {
                    // Set the file for our Master Ant. Dictionary in the configuration
                    
                    TheNewMasterAntibioticDictionary = $"{Strings.Left("CodeDict_Antibiotic_Master.txt", Strings.Len("CodeDict_Antibiotic_Master.txt") - 4)}_{Globals.BaclinkConfig.ImportFile.TestGuidelines}{FileExtensions.Text}";
                    // The master antibiotic file is chosen per test guideline: ".txt" is cut from
                    // the base name, then "_", the guideline and FileExtensions.Text are appended.
                    // The name is set even when that file does not exist.
                    Globals.MasterAntibioticDictionary.DictFileName = TheNewMasterAntibioticDictionary;

                    if (File.Exists(Globals.ApplicationMachinePath + TheNewMasterAntibioticDictionary))
                    {
                        if (!Globals.BatchMode)
                            ConversionMessage?.Invoke(TheNewMasterAntibioticDictionary);

                        //One FormMode is used here - Conversion
                        MaxDictionaryEntries = 100000;
                        DictionaryFlag = false;
                        // This load passes AntibioticDictionaryModifiedDuringSession as its
                        // modified marker, the same variable used for the user antibiotic
                        // dictionary.
                        ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.ConversionCode,
                            ref Globals.MasterAntibioticDictionary, ref BacLinkPathFileName, ref s_masterAntibioticDictionaryEntries,
                            ref MaxDictionaryEntries, ref DictionaryFlag, ref AntibioticDictionaryModifiedDuringSession);
                    }
                }
                #endregion

                #region Open Export File and Define Output Fields

                //Create temp session database if it doesn't exist
                if (!File.Exists(Globals.TemporaryFilesPath + Globals.BacLinkSqlSessionTempFile))
                {
                    // The session database is created only when it is missing and is reused after
                    // that; the output table is then defined inside it.
                    SQLite_Database.CreateDatabase(Globals.TemporaryFilesPath + Globals.BacLinkSqlSessionTempFile);
                }

                //Size the data array to accommodate all of the BacLink export fields + age fields for CALNEVIO
                DefineExportFileFields(ref TheOutputFields, true);

                // If the table cannot be created, only SystemCancelConversion is set. The input is
                // still read, but the copy to the output file is skipped.
                if (!SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.BacLinkSqlSessionTempFile, TempOutputTableName, TheOutputFields))
                {
                    Globals.SystemCancelConversion = true;
                }

                #endregion

                //Raise event
                if (!Globals.BatchMode)
                    ConversionMessage?.Invoke(Resources.DataFile + "\t" + TheInputFilePath + TheInputFileName);

                #region Read MS-Access, MS-SQL, SQLite, Text, or MS-Excel File

                // The dates and the table name limit what is read from the source. The cancel
                // flags and s_importedIsolateCount are checked only after this returns.
                ImportReadFile(ref TheInputFilePath, ref TheInputFileName, ref TheInputTableName, ref TheInputStartDate,
                               ref TheInputEndDate);

                #endregion

                // Alert the user if they cancelled before complete
                if (!Globals.BatchMode && Globals.UserCancelConversion && !Globals.SystemCancelConversion)
                {
                    // The name is copied into a local because a ref parameter cannot be captured
                    // in a lambda. Invoke is synchronous, so the local is final before it is
                    // written back.
                    var filename = TheOutputFileName;
                    // Invoke runs the dialog on the form's UI thread, since this method may be
                    // called from another thread.
                    formInstance.Invoke(new Action(() =>
                    {
                        using (var tempForm = new GeneratePartialOutputOnCancel())
                        {
                            if (FormHelper.ShowModalChild(formInstance, tempForm, false, FormStartPosition.CenterParent) == DialogResult.OK)
                            {
                                overrideUserCancellation = true;
                                // With suffix S, "out.csv" becomes "out" + S + ".csv". For "a.b.c"
                                // only the last extension ".c" is kept after the suffix, because
                                // Path splits at the final period.
                                var suffix = $"_{TorroTec_Resources.Resources.Incomplete}_";
                                if (filename.Contains("."))
                                {
                                    // We want to keep the file extenion.  Append before the last period
                                    var name = Path.GetFileNameWithoutExtension(filename);
                                    var ext = Path.GetExtension(filename);
                                    filename = $"{name}{suffix}{ext}";
                                }
                                else
                                {
                                    // No period, just append to the name
                                    filename = $"{filename}{suffix}";
                                }
                            }
                        }
                    }));

                    // Now we can assign our new value;
                    TheOutputFileName = filename;

                }
                // The wait cursor is raised on every path through this point, whether or not an
                // output file is then written.
                ConversionShowWaitCursor?.Invoke();

                // Output is written when the user did not cancel, or cancelled but chose partial
                // output, and the system did not cancel.
                if ((Globals.UserCancelConversion == false || overrideUserCancellation) && Globals.SystemCancelConversion == false)
                {

                    #region Create Final Text File From BacLinkSqlSessionTempFile

                    if (!Globals.BatchMode)
                    {
                        // The final isolate count is pushed to the display before the copy starts.
                        ConversionRowCountUpdate?.Invoke(s_importedIsolateCount);
                        ConversionMessage?.Invoke(Resources.CreatingOutputFile);
                    }
                    // The session table is copied into the output file, possibly under the
                    // "incomplete" name chosen above.
                    CopyTempFileToExportFile(TheOutputFilePath, TheOutputFileName);

                    #endregion

                }
            }
            catch (Exception ex)
            {
                // The exception is handled and reported here and not rethrown. The run is marked
                // as system-cancelled, and the method still returns its tuple.
                MainModule.SystemErrorHandler(ex, nameof(ImportMain), ModuleName, false, ref TheResult);
                Globals.SystemCancelConversion = true;
            }
            finally
            {
                // Log export file
                ImportMain = s_unmatchedCodesAllFields.Skip(1).Any(singleFieldList => singleFieldList != null && singleFieldList.Skip(1).Any());
                // The new-code arrays start with one unused slot, so these loops run only when
                // something during the read grew them. Each entry from 1 upward is saved into the
                // matching user dictionary.
                if (s_newSpecimensFromMasterDictionary != null)
                {
                    for (Counter = 1; Counter <= Information.UBound(s_newSpecimensFromMasterDictionary, 1); Counter++)
                    {
                        SaveCodeToDictionary(ref Globals.BaclinkConfig.SpecimenDictionary, ref s_newSpecimensFromMasterDictionary[Counter]);
                    }
                }
                if (s_newOrganismsFromMasterDictionary != null)
                {
                    for (Counter = 1; Counter <= Information.UBound(s_newOrganismsFromMasterDictionary, 1); Counter++)
                    {
                        SaveCodeToDictionary(ref Globals.BaclinkConfig.OrganismDictionary, ref s_newOrganismsFromMasterDictionary[Counter]);
                    }
                }
                if (s_newAntibioticsFromMasterDictionary != null)
                {
                    for (Counter = 1; Counter <= Information.UBound(s_newAntibioticsFromMasterDictionary, 1); Counter++)
                    {
                        SaveCodeToDictionary(ref Globals.BaclinkConfig.AntibioticDictionary, ref s_newAntibioticsFromMasterDictionary[Counter]);
                    }
                }

                // The unmatched-codes message is sent even in batch mode, and the detailed log
                // gets all four parallel arrays.
                if (ImportMain)
                {
                    ConversionMessage?.Invoke(Resources.BacLinkDidNotUnderstandAllOfTheCodesInYourDataFile);
                    CodeLogging.CreateBacLinkLog(s_unmatchedCodesAllFields, s_unmatchedCodesAllFieldsNumberOfIsolates, s_unmatchedCodesAllFieldsPatientNumbers, s_unmatchedCodesAllFieldsSpecimenNumbers);
                }

                // Log newcode file to a temp file in AppPath, success or failure
                using (var unmatchedCodeLock = SharedResourceLock.Acquire("file", SharedResourceLock.NormalizePath(Globals.ApplicationPath + Globals.BaclinkNewCodeFile), SharedResourceLock.SharedFileTimeout))
                {
                    // The new-code file in Globals.ApplicationPath is shared, so writing it and
                    // copying it happen under a named file lock with a timeout. The two ref flags
                    // from FileExists are not used.
                    bool dummy1 = false;
                    bool dummy2 = false;
                    if (modDatabaseRoutines.FileExists(Globals.ApplicationPath, Globals.BaclinkNewCodeFile, ref dummy1, ref dummy2))
                    {
                        // An existing new-code file is replaced with no prompt before it is
                        // written again, whether or not the conversion succeeded.
                        FileHelper.ReplaceFile(Globals.ApplicationPath, Globals.BaclinkNewCodeFile, false);
                    }
                    if (s_unmatchedCodesAllFields != null)
                    {
                        using (StreamWriter w = new StreamWriter(Globals.ApplicationPath + Globals.BaclinkNewCodeFile))
                        {
                            // Outer slots 1 to UBound match BacLink fields, and the two slots
                            // after them hold antibiotic codes and antibiotic results.
                            for (Counter = 1; Counter <= Information.UBound(s_unmatchedCodesAllFields, 1); Counter++)
                            {
                                if (s_unmatchedCodesAllFields[Counter] != null)
                                {
                                    // With a field UBound of 40, slots 1 to 40 take the export
                                    // field description, slot 41 "Antibiotic" and slot 42
                                    // "Antibiotic result". The label carries over to any later
                                    // slot.
                                    if (Counter <= Information.UBound(Globals.BacLinkFields, 1))
                                    {
                                        TheQUARIVANCode = Globals.BacLinkFields[Counter].ExportField.Description;
                                    }
                                    else if (Counter == Information.UBound(Globals.BacLinkFields, 1) + 1)
                                    {
                                        TheQUARIVANCode = "Antibiotic";
                                    }
                                    else if (Counter == Information.UBound(Globals.BacLinkFields, 1) + 2)
                                    {
                                        TheQUARIVANCode = "Antibiotic result";
                                    }

                                    // One tab-separated line is written per unmatched code: field
                                    // label, code, isolate count, patient numbers and specimen
                                    // numbers, taken from the same indices of the parallel arrays.
                                    for (SubCounter = 1; SubCounter <= Information.UBound(s_unmatchedCodesAllFields[Counter], 1); SubCounter++)
                                    {
                                        w.WriteLine(string.Join("\t", new object[]
                                        {
                                            TheQUARIVANCode,
                                            s_unmatchedCodesAllFields[Counter][SubCounter],
                                            s_unmatchedCodesAllFieldsNumberOfIsolates[Counter][SubCounter],
                                            DatabaseHelper.NullSafeString(s_unmatchedCodesAllFieldsPatientNumbers[Counter][SubCounter]),
                                            DatabaseHelper.NullSafeString(s_unmatchedCodesAllFieldsSpecimenNumbers[Counter][SubCounter])
                                        }));
                                    }
                                }
                            }
                        }
                    }

                    // Write a copy into our output path
                    var newCodeFile = Path.GetFileNameWithoutExtension(TheOutputFileName) + "_" + Globals.BaclinkNewCodeFile;
                    // The copy is named after the output file. For an output of "result.txt" it
                    // becomes "result_" followed by BaclinkNewCodeFile, and any existing copy is
                    // replaced with no prompt.
                    FileHelper.ReplaceFile(TheOutputFilePath, newCodeFile, false);
                    if (File.Exists(Globals.ApplicationPath + Globals.BaclinkNewCodeFile))
                    {
                        try
                        {
                            // The copy overwrites the target. A lock or access failure is ignored,
                            // but any other exception is not caught here and leaves the method.
                            File.Copy(Globals.ApplicationPath + Globals.BaclinkNewCodeFile, TheOutputFilePath + newCodeFile, true);
                        }
                        catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
                        {
                            // File locked or access denied, do not copy
                        }
                    }
                }
            }

            // The tuple holds whether any code was left unmatched and how many isolates were
            // imported. The try block only gets here when it did not return early.
            return new Tuple<bool, long>(ImportMain, s_importedIsolateCount);

        }
    }
}
