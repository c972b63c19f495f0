using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using TorroTec;
using TorroTec.DataManipulation;

namespace CALNEVIO
{
    /// <summary>
    /// Database-layer helper routines: file-list validation, list manipulation, table structure comparison,
    /// age parsing, EARS-Net data-source lookup and value list searching.
    /// Some methods operate on module-level state in <see cref="Globals"/> and <see cref="modAnalysisRoutines"/>.
    /// </summary>
    internal static partial class modDatabaseTools
    {
        /// <summary>Module name used in error logging.</summary>
        private const string ModuleName = "modDatabaseTools";

        /// <summary>Shared hasher instance used for salted identifier hashing.</summary>
        private static Hashing s_userProvidedSaltHasher = null;
        /// <summary>Cached regex for valid age input (digits, optionally followed by a unit code). See <see cref="ValidAgePattern"/>.</summary>
        private static Regex s_myValidAgePattern = null;
        /// <summary>Cached regex matching digits-only age input. See <see cref="NumericAgeOnly"/>.</summary>
        private static Regex s_myNumericAgeOnly = null;

        /// <summary>Name of the isolate count field.</summary>
        private const string IsoCountField = "IsoCount";

        /// <summary>
        /// Check whether a file-list file has a valid entry (first non-empty line).
        /// </summary>
        /// <param name="ThePath">Directory containing the file-list file.</param>
        /// <param name="TheName">File name of the file-list file.</param>
        /// <returns>True if the first non-empty line is a well-formed path or URL; otherwise false.</returns>
        public static bool CheckValidFileListFile(string ThePath, string TheName)
        {
            // ThePath is joined to TheName with no separator added, so it must already end with
            // one. Only the first non-empty line decides the result; later lines are never read.
            using (var TheReadObject = new StreamReader(ThePath + TheName))
            {
                while ((TheReadObject.EndOfStream == false))
                {
                    string TheData = TheReadObject.ReadLine();
                    // The line is trimmed and lower-cased before the URI check, so surrounding
                    // blanks and letter case do not affect the result.
                    TheData = modDatabaseTools.SmartLowerCase(TheData.Trim());
                    if (!string.IsNullOrEmpty(TheData))
                    {
                        // RelativeOrAbsolute accepts both bare relative entries and full paths or
                        // URLs as a well-formed first line.
                        return Uri.IsWellFormedUriString(TheData, UriKind.RelativeOrAbsolute);
                    }
                }
                // An empty file, or one holding only blank lines, is reported as invalid.
                return false;
            }
        }

        /// <summary>
        /// Determine whether a (path, name) pair has already been added to the analysis file list.
        /// </summary>
        /// <param name="analysisPaths">Listbox holding analysis file paths (key/value pairs).</param>
        /// <param name="analysisFileNames">Listbox holding analysis file names (key/value pairs).</param>
        /// <param name="fileName">Candidate path and file name to check.</param>
        /// <returns>True if a matching entry is already present; otherwise false.</returns>
        public static bool IsFileAlreadySelected(ListBox analysisPaths, ListBox analysisFileNames, string fileName)
        {
            for (int TheIndex = 0, loopTo = analysisPaths.Items.Count - 1; TheIndex <= loopTo; TheIndex++)
            {
                // Both list boxes are read at the same index, so they must hold the same number of
                // items, paired position by position. Each pair's Key values are joined into one
                // full path to compare.
                string TheSelectedFile = Conversions.ToString(Operators.AddObject(((dynamic)analysisPaths.Items[TheIndex]).Key, ((dynamic)analysisFileNames.Items[TheIndex]).Key));
                // The comparison ignores case, so paths differing only in letter case count as the
                // same file.
                if (TheSelectedFile.ToLowerInvariant() == fileName.ToLowerInvariant())
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Add the files listed in a file-list file to the analysis file arrays, validating each entry
        /// and reporting any problems via message boxes.
        /// </summary>
        /// <param name="TheFileName">Directory containing the file-list file.</param>
        /// <param name="TheFilePath">File name of the file-list file.</param>
        /// <param name="TheDefaultFilePath">Default directory for the analysis files.</param>
        /// <param name="TheListFilePaths">Output array of analysis file paths.</param>
        /// <param name="TheListFileNames">Output array of analysis file names.</param>
        /// <param name="IfFillListBox">True to also populate the file path and file name listboxes.</param>
        /// <param name="TheFileNameListBox">Listbox receiving file names when <paramref name="IfFillListBox"/> is true.</param>
        /// <param name="TheFilePathListBox">Listbox receiving paths when <paramref name="IfFillListBox"/> is true.</param>
        /// <param name="TheCancelReading">Set true if the user cancels further reading.</param>
        /// <param name="IfDisplayMessages">True to show informative message boxes for problems/prompts.</param>
        /// <returns>True if reading completed without cancellation; false if cancelled.</returns>
        public static bool AddFileListFiles(ref string TheFileName, ref string TheFilePath, string TheDefaultFilePath, ref string[] TheListFilePaths, ref string[] TheListFileNames, ref bool IfFillListBox, ref ListBox TheFileNameListBox, ref ListBox TheFilePathListBox, ref bool TheCancelReading, ref bool IfDisplayMessages)
        {
            // The flag is reset first so that a value left over from an earlier call cannot stop
            // this read.
            TheCancelReading = false;
            // The first argument is used as the directory and the second as the file name, joined
            // with no separator added.
            using (var TheReadObject = new StreamReader(TheFileName + TheFilePath))
            {
                while ((TheReadObject.EndOfStream == false))
                {
                    // Lines are trimmed before use, so entries padded with blanks still resolve;
                    // blank lines are skipped.
                    string TheData = TheReadObject.ReadLine().Trim();
                    string TheNewDataFilePath = string.Empty;
                    string TheNewDataFileName = string.Empty;
                    if (!string.IsNullOrEmpty(TheData))
                    {
                        // An entry holding a wildcard or a directory separator is split into path
                        // and name, relative to the default directory. Any other entry is taken as
                        // a bare file name inside the default directory.
                        if (TheData.Contains("*") || TheData.Contains(Conversions.ToString(Path.DirectorySeparatorChar)))
                        {
                            // File is specified with path and name

                            string TheStartPath = FixPathName(TheDefaultFilePath);
                            ExtractFileNamePath(TheData, ref TheNewDataFilePath, ref TheNewDataFileName, TheStartPath);
                        }
                        else
                        {
                            TheNewDataFilePath = FixPathName(TheDefaultFilePath);
                            TheNewDataFileName = TheData;
                        }
                        // A missing file is handled before the duplicate and validity checks, so
                        // those checks only run on files that exist.
                        if (!File.Exists(TheNewDataFilePath + TheNewDataFileName))
                        {
                            string questionText = $"{TorroTec_Resources.Resources.FileName} = {TheNewDataFilePath}{TheNewDataFileName}{Constants.vbCrLf}{Constants.vbCrLf}{TorroTec_Resources.Resources.TheFileWasNotFound}{Constants.vbCrLf}{TorroTec_Resources.Resources.DoYouWishToContinueReadingTheFiles}";
                            // With messages turned off, a missing file is skipped silently and
                            // reading goes on; the user is never asked.
                            if (IfDisplayMessages == false || MessageBox.Show(questionText, TorroTec_Resources.Resources.TheFileWasNotFound, MessageBoxButtons.YesNo) == DialogResult.Yes)
                            {
                                // OK; continue reading file list
                                continue;
                            }
                            else
                            {
                                // This is the only path that leaves the method directly. The other
                                // cancel paths set the flag and break, reaching the same false
                                // result at the end.
                                TheCancelReading = true;
                                return false;
                            }
                        }
                        // A duplicate is only reported. It is never added twice, and it never
                        // cancels reading.
                        if (IsFileAlreadySelected(TheFilePathListBox, TheFileNameListBox, TheNewDataFilePath + TheNewDataFileName))
                        {
                            if (IfDisplayMessages)
                            {
                                MessageBox.Show(TorroTec_Resources.Resources.ThisFileHasAlreadyBeenSelected + "\r\n\r\n" + TheNewDataFilePath + TheNewDataFileName);
                            }
                        }
                        else
                        {
                            bool TheFileIsExcel = false;
                            // The final true argument and TheFileIsExcel are passed through to
                            // FileExists; the Excel flag is not used afterwards in this method.
                            if (FileExists(TheNewDataFilePath, TheNewDataFileName, true, ref TheFileIsExcel))
                            {
                                string invalidDataReason = string.Empty;
                                if (CheckValidDataFile(TheNewDataFilePath, TheNewDataFileName, ref invalidDataReason))
                                {
                                    // Good file

                                    Array.Resize(ref TheListFileNames, Information.UBound(TheListFileNames, 1) + 1 + 1);
                                    // Each array grows by exactly one slot, and the new entry goes
                                    // into the last index, so names and paths stay paired by
                                    // index.
                                    Array.Resize(ref TheListFilePaths, Information.UBound(TheListFilePaths, 1) + 1 + 1);
                                    TheListFileNames[Information.UBound(TheListFileNames, 1)] = TheNewDataFileName;
                                    TheListFilePaths[Information.UBound(TheListFilePaths, 1)] = TheNewDataFilePath;
                                    if (IfFillListBox)
                                    {
                                        // Fill listbox with data file path and name

                                        TheFileNameListBox.Items.Add(new KeyValuePair<string, string>((TheNewDataFileName), (TheNewDataFileName)));
                                        TheFileNameListBox.DisplayMember = "Key";
                                        // The newest name is selected; the path box gets no
                                        // selection.
                                        TheFileNameListBox.SelectedIndex = TheFileNameListBox.Items.Count - 1;
                                        TheFilePathListBox.Items.Add(new KeyValuePair<string, string>((TheNewDataFilePath), (TheNewDataFilePath)));
                                        TheFilePathListBox.DisplayMember = "Key";
                                    }
                                }
                                else if (IfDisplayMessages)
                                {
                                    // Answering No stops reading after this entry. Answering Yes
                                    // keeps going with the next line.
                                    switch (Interaction.MsgBox(TorroTec_Resources.Resources.FileName + " = " + TheNewDataFilePath + TheNewDataFileName + "\r\r" + TorroTec_Resources.Resources.ThisIsNotAValidCALNEVIODataFile + "\r" + TorroTec_Resources.Resources.DoYouWantToContinueReadingTheDataFiles, MsgBoxStyle.YesNo, null))
                                    {
                                        case MsgBoxResult.Yes:
                                            {
                                                TheCancelReading = false;
                                                break;
                                            }

                                        case MsgBoxResult.No:
                                            {
                                                TheCancelReading = true;
                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    TheCancelReading = false;
                                }
                            }
                            else
                            {
                                // Bad file

                                TheNewDataFileName = Strings.Left(TheNewDataFileName, 255);
                                // Both parts are cut to 255 characters before they appear in the
                                // message, which keeps the dialog text bounded.
                                TheNewDataFilePath = Strings.Left(TheNewDataFilePath, 255);
                                if (IfDisplayMessages)
                                {
                                    switch (Interaction.MsgBox(TorroTec_Resources.Resources.FileName + " = " + TheNewDataFilePath + TheNewDataFileName + "\r\r" + TorroTec_Resources.Resources.TheFileWasNotFound + "\r" + TorroTec_Resources.Resources.DoYouWantToContinueReadingTheDataFiles, MsgBoxStyle.YesNo, null))
                                    {
                                        case MsgBoxResult.Yes:
                                            {
                                                TheCancelReading = false;
                                                break;
                                            }

                                        case MsgBoxResult.No:
                                            {
                                                TheCancelReading = true;
                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    TheCancelReading = false;
                                }
                            }

                            // A cancel from either invalid-file dialog ends the loop at once, so
                            // no later entries are added.
                            if (TheCancelReading)
                                break;
                        }
                    }
                }
            }
            // The result is false exactly when the user cancelled; skipped, missing or duplicate
            // entries still return true.
            return !TheCancelReading;
        }

        /// <summary>
        /// Move selected entries in a list box up (-1) or down (1), preserving selection.
        /// </summary>
        /// <param name="thePosition">Direction: -1 moves up, 1 moves down.</param>
        /// <param name="lstBox">The list box whose selected item(s) will be moved.</param>
        /// <returns>True if the move was performed; false if no valid selection or direction.</returns>
        public static bool ResetList(int thePosition, ref ListBox lstBox)
        {
            // Only -1 and 1 are accepted as directions, and there must be a selection. Any other
            // step size returns false with the list unchanged.
            if ((lstBox.SelectedItem == null || lstBox.SelectedIndex < 0 || !new int[] { -1, 1 }.Contains(thePosition)))
                return false;
            var indicesToMove = new List<int>();
            // The indices are copied first because moving items changes SelectedIndices while the
            // loop runs.
            foreach (int idx in lstBox.SelectedIndices)
            {
                indicesToMove.Add(idx);
            }
            if (thePosition == 1)
            {
                // When moving down, the lowest selected item moves first. Otherwise an item would
                // land on a neighbour that has not moved yet and be blocked.
                indicesToMove.Reverse();
            }
            foreach (int curIndex in indicesToMove)
            {
                int newIndex = curIndex + thePosition;
                // An item does not move past either end of the list or onto a slot that is still
                // selected. A contiguous selected block at an edge therefore stays put, and the
                // order inside it is kept.
                if (newIndex >= 0 && newIndex < lstBox.Items.Count && !lstBox.SelectedIndices.Contains(newIndex))
                {
                    var curItem = lstBox.Items[curIndex];
                    lstBox.Items.Remove(curItem);
                    lstBox.Items.Insert(newIndex, curItem);
                    // The moved item is selected again, because removing and inserting it drops
                    // its selection.
                    lstBox.SetSelected(newIndex, true);
                }
            }
            // True means the input was valid, not that anything moved. A block already at the edge
            // still returns true.
            return true;
        }

        /// <summary>
        /// Compare two isolate-table structures, reporting missing/extra fields and differing field lengths.
        /// </summary>
        /// <param name="labDataFields">Field definitions for the lab (isolate) table.</param>
        /// <param name="TheDataFilePath">Directory containing the data file.</param>
        /// <param name="TheDataFileName">Name of the data file.</param>
        /// <param name="dataFileFields">Output: field definitions extracted from the data file.</param>
        /// <param name="TheDataFileMissingLabField">Output: indices (in lab table) of lab fields missing from the data file.</param>
        /// <param name="TheLabMissingDataFileField">Output: indices (in data file) of data file fields missing from the lab table.</param>
        /// <param name="TheDifferentFieldLengths">Output: matched field-length mismatches (2 x n).</param>
        /// <param name="SameSequence">Set false when field names appear out of sequence between the two tables.</param>
        /// <returns>True if any mismatch (missing field or differing field length) was found.</returns>
        public static bool FindFileDifferences(ref DataField[] labDataFields, ref string TheDataFilePath, ref string TheDataFileName, ref DataField[] dataFileFields, ref int[] TheDataFileMissingLabField, ref int[] TheLabMissingDataFileField, ref int[,] TheDifferentFieldLengths, ref bool SameSequence)
        {
            int dataFileFieldIndex = 0;
            TorroTec.DataManipulation.ManipulationLibrary.GetFileStructure(
                TheDataFilePath,
                TheDataFileName,
                ref dataFileFields, ref dataFileFieldIndex, labDataFields);

            int dataFileFieldMissingIndex = 0;
            int dataFieldCountIndex = 0;

            // All output arrays are 1-based: slot 0 stays unused and the counters start writing at
            // index 1. The sizes here are upper bounds; the arrays are cut down after both scans.
            TheLabMissingDataFileField = new int[dataFileFields.Count() + 1];
            TheDataFileMissingLabField = new int[Information.UBound(labDataFields) + 1];
            TheDifferentFieldLengths = new int[2, dataFileFields.Count() + 1];
            SameSequence = true;

            // Data-file field 0 is skipped, matching the 1-based field arrays.
            for (int dataFileFieldsIndex = 1; dataFileFieldsIndex <= (dataFileFields.Count() - 1); dataFileFieldsIndex++)
            {
                bool bFound = false;

                //  check if same field order
                if (dataFileFieldsIndex <= Information.UBound(labDataFields) & SameSequence == true)
                {
                    // A null name is compared as the empty string here and in every name
                    // comparison below.
                    if ((dataFileFields[dataFileFieldsIndex].dbName ?? "") != (labDataFields[dataFileFieldsIndex].dbName ?? ""))
                    {
                        SameSequence = false;
                    }
                }

                // The first lab field with the same name is taken as the match, and the search
                // stops there.
                for (int labDataFieldIndex = 1; labDataFieldIndex <= Information.UBound(labDataFields); labDataFieldIndex++)
                {
                    if ((dataFileFields[dataFileFieldsIndex].dbName ?? "") == (labDataFields[labDataFieldIndex].dbName ?? ""))
                    {
                        bFound = true;
                        //  flag if columns have different lengths

                        //  but not for Notes field; user can make longer
                        if (dataFileFields[dataFileFieldsIndex].dbLength == int.MaxValue)
                            break;

                        //  Do not need to check field lengths of dates, which are fixed
                        if ((dataFileFields[dataFileFieldsIndex].dbType ?? "") != (FieldTypes.Date_ ?? "") && dataFileFields[dataFileFieldsIndex].dbLength != labDataFields[labDataFieldIndex].dbLength)
                        {
                            // Each mismatch fills column n of a 2-row table: row 0 holds the
                            // data-file index and row 1 the lab index. For example, a first
                            // mismatch between data field 4 and lab field 6 gives [0,1]=4 and
                            // [1,1]=6.
                            dataFieldCountIndex = dataFieldCountIndex + 1;
                            TheDifferentFieldLengths[0, dataFieldCountIndex] = dataFileFieldsIndex;
                            TheDifferentFieldLengths[1, dataFieldCountIndex] = labDataFieldIndex;
                        }
                        break;
                    }
                    else if ((dataFileFields[dataFileFieldsIndex].dbName ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))
                    {
                        // skip row_id field, since this is going to be added later

                        bFound = true;
                        break;
                    }
                }

                //  column not found; add to list of missing columns
                if (!bFound)
                {
                    //  add column to column missing list
                    dataFileFieldMissingIndex = dataFileFieldMissingIndex + 1;
                    // Entries are data-file indices, stored from slot 1 onward.
                    TheLabMissingDataFileField[dataFileFieldMissingIndex] = dataFileFieldsIndex;
                }
            }

            //  look for columns in lab fields but not in data file fields
            int labFieldMissingIndex = 0;
            {
                {
                    var withBlock = labDataFields;
                    for (int labDataFieldIndex = 1; labDataFieldIndex <= Information.UBound(labDataFields); labDataFieldIndex++)
                    {
                        bool bFound = false;
                        // Unlike the first scan, this scan starts at data-file field 0, so a lab
                        // field named like data field 0 counts as present.
                        for (int dataFileFieldsIndex = 0; dataFileFieldsIndex <= (dataFileFields.Count() - 1); dataFileFieldsIndex++)
                        {
                            if ((withBlock[labDataFieldIndex].dbName ?? "") == (dataFileFields[dataFileFieldsIndex].dbName ?? ""))
                            {
                                bFound = true;
                                break;
                            }
                        }

                        //  column not found; add to list of missing columns
                        if (!bFound)
                        {
                            //  add column to column missing list
                            labFieldMissingIndex = labFieldMissingIndex + 1;
                            // Entries are lab-table indices, stored from slot 1 onward.
                            TheDataFileMissingLabField[labFieldMissingIndex] = labDataFieldIndex;
                        }
                    }
                }
            }
            // Each array is cut to its count plus the unused slot 0. For example, two missing
            // fields give a length of 3 with entries at 1 and 2. With no misses the length is 1.
            Array.Resize(ref TheLabMissingDataFileField, dataFileFieldMissingIndex + 1);
            Array.Resize(ref TheDataFileMissingLabField, labFieldMissingIndex + 1);

            var oldArray = TheDifferentFieldLengths;
            // The length table is rebuilt with dataFieldCountIndex+1 columns. Its contents are
            // copied row by row from the oversized table.
            TheDifferentFieldLengths = new int[2, dataFieldCountIndex + 1];

            if (oldArray != null)
            {
                // This value is Length divided by the column count, which equals the row count, 2.
                var oldCols = oldArray.GetLength(1) == 0 ? 0 : oldArray.Length / oldArray.GetLength(1);
                var newColsCopy = Math.Min(oldArray.GetLength(1), TheDifferentFieldLengths.GetLength(1));

                for (int row = 0; row <= oldCols - 1; row++)
                {
                    // Each row lies in one flat block in row-major order, so row r starts at r
                    // times the column count in both arrays.
                    Array.Copy(oldArray, row * oldArray.GetLength(1), TheDifferentFieldLengths, row * TheDifferentFieldLengths.GetLength(1), newColsCopy);
                }
            }

            //  look for any field problems; zero means no problem
            return labFieldMissingIndex > 0 || dataFileFieldMissingIndex > 0 || dataFieldCountIndex > 0 ? true : false;
        }

        /// <summary>Validation pattern for age input: integer optionally followed by a known age-code suffix.</summary>
        private static Regex ValidAgePattern
        {
            get
            {
                // The pattern is built once, on first use, from AgeCodes.AllCodes and then reused.
                // Later changes to the code list do not rebuild it.
                if (s_myValidAgePattern == null)
                {
                    // ^ is start of input

                    //       0 or more digits from 0-9 followed by
                    //       optional units as described by AgeCodes

                    //       $ is end of input

                    //       RegexOptions.IgnoreCase supports upper or lower case input data

                    //       RegexOptions.Compiled improves performance since we will reuse the regex
                    s_myValidAgePattern = new Regex(string.Format(@"^\d+(|{0})$", string.Join("|", AgeCodes.AllCodes)), RegexOptions.Compiled | RegexOptions.IgnoreCase);
                }

                return s_myValidAgePattern;
            }
        }

        /// <summary>Pattern matching age input composed solely of digits (age already converted to years).</summary>
        private static Regex NumericAgeOnly
        {
            get
            {
                // The pattern is built once and then reused. IgnoreCase has no effect on a
                // digits-only pattern.
                if (s_myNumericAgeOnly == null)
                {
                    // ^ is start of input

                    //       1 or more digits from 0-9

                    //       $ is end of input

                    //       RegexOptions.IgnoreCase supports upper or lower case input data

                    //       RegexOptions.Compiled improves performance since we will reuse the regex
                    s_myNumericAgeOnly = new Regex(@"^\d+$", RegexOptions.Compiled | RegexOptions.IgnoreCase);
                }

                return s_myNumericAgeOnly;
            }
        }

        /// <summary>
        /// Validate and normalize an age value (numeric with optional unit suffix), converting it to years.
        /// </summary>
        /// <param name="ageInputString">Age text from data, e.g. "5", "5d", "5m", "5y". Updated with normalized value on success.</param>
        /// <returns>True if the age string is valid; false otherwise (input unchanged).</returns>
        public static bool CheckValidAge(ref string ageInputString)
        {
            // Null, empty or blank text, and text with spaces or an unknown suffix, is rejected
            // with the input left unchanged.
            if (!string.IsNullOrWhiteSpace(ageInputString) && modDatabaseTools.ValidAgePattern.IsMatch(ageInputString))
            {
                // fix case; age suffix needs to always be lower

                int age;
                // Plain digits are taken as years.
                string ageSuffix = "y";
                // The digits-only check must come first. Otherwise the last digit would be treated
                // as a suffix and cut off.
                if (modDatabaseTools.NumericAgeOnly.IsMatch(ageInputString))
                {
                    // just digits; nothing to fix; type conversion simple since number should already be valid since it is validated against a Regex

                    if (!int.TryParse(ageInputString, out age))
                        return false;
                }
                else
                {
                    // fix case on suffix, eg 'Y' becomes 'y'

                    // type conversion a bit more complicated since we have to parse out the integer and validate the suffix

                    ageSuffix = ageInputString.Last().ToString().NullSafeLowerInvariant();
                    // Only the final character is taken as the suffix, so this relies on every age
                    // code being one character long. A digit string too large for Int32 makes the
                    // method return false.
                    if (!int.TryParse(ageInputString.Substring(0, ageInputString.Length - 1), out age))
                        return false;
                }

                // keep as much data as possible; for example 0d should be converted to 0y so we can find data bugs

                string ageConvertedToYears = modDatabaseTools.AgeCodes.FormatNumericAge(age, ageSuffix);
                // If FormatNumericAge returns an empty string the age counts as invalid, and the
                // caller's text is not changed.
                if (!string.IsNullOrEmpty(ageConvertedToYears))
                {
                    ageInputString = ageConvertedToYears;
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Get the current isolate recordset output name based on the analysis study type and iteration counters.
        /// </summary>
        public static string GetIsolateRecordsetName()
        {
            // Study types not listed below return an empty name.
            string TheIsolateRecordsetName = string.Empty;

            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        string tempName = "ProfileListing";
                        // The base name is adjusted using the shared file and organism iteration
                        // counters, so the result depends on where the analysis loop currently is.
                        TheIsolateRecordsetName = modAnalysisRoutines.AdjustOutputRecordsetName(ref tempName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);
                        // Only the resistance-profile study resets this summary row marker to -1
                        // here.
                        modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 = -1;
                        break;
                    }

                case AnalysisStudyTypes.AntibioticProphylaxis3GC:
                case AnalysisStudyTypes.AntibioticProphylaxis5seg:
                    {
                        string tempName = "IsolateListing";
                        TheIsolateRecordsetName = modAnalysisRoutines.AdjustOutputRecordsetName(ref tempName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);
                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        // Cluster alerts use the profile listing or the isolate listing, depending
                        // on the module-level flag set elsewhere.
                        if (modAnalysisRoutines.m1_ClusterAlertsNeedsProfiles)
                        {
                            string tempName = "ProfileListing";
                            TheIsolateRecordsetName = modAnalysisRoutines.AdjustOutputRecordsetName(ref tempName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);
                        }
                        else
                        {
                            string tempName = "IsolateListing";
                            TheIsolateRecordsetName = modAnalysisRoutines.AdjustOutputRecordsetName(ref tempName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);
                        }

                        break;
                    }
            }
            return TheIsolateRecordsetName;
        }

        /// <summary>
        /// Get the official EARS-Net data source name for a given ISO country code.
        /// </summary>
        /// <returns>The EARS-Net data-source identifier (e.g. "AT-EARSS"); "UNK" when the code is empty; otherwise the code followed by "TESTDS".</returns>
        public static string GetEARS_NetDataSource(string TheIsoCountryCode)
        {
            // last updated 5/13/25

            switch (TheIsoCountryCode ?? "")
            {
                case "AT":
                    {
                        return "AT-EARSS";
                    }

                case "BE":
                    {
                        return "BE-NSIH_AMR";
                    }

                case "BG":
                    {
                        return "BG-AMR";
                    }

                case "CY":
                    {
                        return "CY-EARSS";
                    }

                case "CZ":
                    {
                        return "CZ-EARS";
                    }

                case "DE":
                    {
                        return "DE-ARS";
                    }

                case "DK":
                    {
                        return "DK-DANMAP";
                    }

                case "EE":
                    {
                        return "EE-AMR";
                    }

                case "EL":
                case "GR":   // EL is preferred officially; GR still used

                    {
                        return "EL-AMR";
                    }

                case "ES":
                    {
                        return "ES-AMR";
                    }

                case "FI":
                    {
                        return "FI-FINRES";
                    }

                case "FR":
                    {
                        return "FR-ONERBA";
                    }

                case "HR":
                    {
                        return "HR-AMR";
                    }

                case "HU":
                    {
                        return "HU-ANTIBIOTIC_RESISTANCE";
                    }

                case "IE":
                    {
                        return "IE-EARS-Net";
                    }

                case "IS":
                    {
                        return "IS-AMR";
                    }

                case "IT":
                    {
                        return "IT-ARISS";
                    }

                case "LT":
                    {
                        return "LT-National_Laboratory";
                    }

                case "LU":
                    {
                        return "LU-AMR";
                    }

                case "LV":
                    {
                        return "LV-AMR";
                    }

                case "MT":
                    {
                        return "MT-MDH-ICU";
                    }

                case "NL":
                    {
                        return "NL-AMR";
                    }

                case "NO":
                    {
                        return "NO-NORM";
                    }

                case "PL":
                    {
                        return "PL-AMR";
                    }

                case "PT":
                    {
                        return "PT-AMR";
                    }

                case "RO":
                    {
                        return "RO-RNSSy";
                    }

                case "SE":
                    {
                        return "SE-SMI-AMR";
                    }

                case "SI":
                    {
                        return "SI-AMR";
                    }

                case "UK":
                    {
                        return "UK-AMR";
                    }
                case "AM":
                    {
                        return "AM-AMR";
                    }
                case "AZ":
                    {
                        return "AZ-AMR";
                    }
                case "BY":
                    {
                        return "BY-AMR";
                    }
                case "GE":
                    {
                        return "GE-AMR";
                    }
                case "KZ":
                    {
                        return "KZ-AMR";
                    }
                case "KG":
                    {
                        return "KG-AMR";
                    }
                case "MD":
                    {
                        return "MD-AMR";
                    }
                case "RU":
                    {
                        return "RU-AMR";
                    }
                case "TJ":
                    {
                        return "TJ-AMR";
                    }
                case "TM":
                    {
                        return "TM-AMR";
                    }
                case "UA":
                    {
                        return "UA-AMR";
                    }
                case "UZ":
                    {
                        return "UZ-AMR";
                    }
                case "AL":
                    {
                        return "AL-AMR";
                    }
                case "BA":
                    {
                        return "BA-AMR";
                    }
                case "MK":
                    {
                        return "MK-AMR";
                    }
                case "ME":
                    {
                        return "ME-AMR";
                    }
                case "RS":
                    {
                        return "RS-AMR";
                    }
                case "IL":
                    {
                        return "IL-AMR";
                    }
                case "CH":
                    {
                        return "CH-AMR";
                    }

                default:
                    {
                        // Empty or null input gives "UNK".
                        if ((TheIsoCountryCode ?? "") == "")
                        {
                            return "UNK";
                        }
                        else
                        {
                            // Any other unlisted code has the suffix appended with no separator;
                            // for example, "XX" gives "XXTESTDS".
                            return TheIsoCountryCode + "TESTDS";
                        }
                    }
            }
        }

        /// <summary>
        /// Reports whether a path refers to an existing directory.
        /// </summary>
        /// <param name="TheTestPath">Path to test.</param>
        /// <returns>True if the path is an existing directory.</returns>
        public static bool IsDirectory(ref string TheTestPath)
        {
            // This is false for an existing file as well as for a missing path.
            return Directory.Exists(TheTestPath);
        }

        /// <summary>
        /// Determine whether a coded body site represents urine.
        /// </summary>
        /// <param name="TheCodeNumber">Body-site code number as text.</param>
        /// <returns>True if the code number is one of the known urine sites.</returns>
        public static bool IsUrine(ref string TheCodeNumber)
        {
            bool isUrine = default;

            // Val reads only the leading number, so "11abc" is taken as 11. Text with no leading
            // number gives 0, which is not a urine code.
            switch (Conversion.Val(TheCodeNumber))
            {
                case 11d:    // UTI

                case 78d: // Bladder (Cath)

                case 10d: // Urine

                case 59d:  // Kidney

                case 108d: // Nephrostomy

                case 79d: // Suprapubic (Cath)

                case 130d: // Urinal

                case 131d:  // Uroscopio secundario

                case 80d: // Ureteral (Cath)

                case 132d: // Urosco muestra randon
                           // Urine and kidney
                    {
                        isUrine = true;
                        break;
                    }

                default:
                    {
                        isUrine = false;
                        break;
                    }
            }
            return isUrine;
        }

        /// <summary>
        /// Scan a field list for disk-diffusion (zone) and micro-dilution (MIC_) data columns that contain data.
        /// </summary>
        /// <param name="TheDataFields">Field definitions for the data table.</param>
        /// <param name="TheColumnHasData">Per-column flags indicating whether the column contains data.</param>
        /// <param name="IfDiskDataFound">Set true if zone data is found.</param>
        /// <param name="IfMicDataFound">Set true if MIC data is found.</param>
        /// <param name="IfMicHalfDilutionsFound">Set true if a half-dilution MIC column with data is found.</param>
        public static void LookForDiskMicData(ref DataField[] TheDataFields, ref bool[] TheColumnHasData, ref bool IfDiskDataFound, ref bool IfMicDataFound, ref bool IfMicHalfDilutionsFound)
        {
            int columnIndex;
            // For any other study type this method returns at once and leaves the three output
            // flags unchanged.
            if (Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.AntibioticProphylaxis3GC || Globals.Analysis.Study == AnalysisStudyTypes.AntibioticProphylaxis5seg)
            {
                // clear variables

                IfDiskDataFound = false;
                IfMicDataFound = false;
                IfMicHalfDilutionsFound = false;

                // find Disk Zone and MIC data

                {
                    // Field 0 is skipped. TheColumnHasData must have at least as many entries as
                    // TheDataFields, indexed the same way.
                    int loopTo = Information.UBound(TheDataFields, 1);
                    for (columnIndex = 1; columnIndex <= loopTo; columnIndex++)
                    {
                        // The match uses the first four characters of the name, in upper case, so
                        // "zone…" and "Mic_…" are also recognised.
                        switch (Strings.Left(TheDataFields[columnIndex].dbName, 4).NullSafeUpperInvariant() ?? "")
                        {
                            case "ZONE":
                                {
                                    if (!TheColumnHasData[columnIndex])
                                        break;
                                    IfDiskDataFound = true;
                                    break;
                                }

                            case "MIC_":
                                {
                                    if (TheColumnHasData[columnIndex])
                                    {
                                        IfMicDataFound = true;
                                        // The text after "MIC_" is read as a number and looked up
                                        // in MicHalfDilutions. A name with no numeric part reads
                                        // as 0.
                                        float temp_MIC = (float)Conversion.Val(Strings.Mid(TheDataFields[columnIndex].dbName, 5));
                                        if (MicHalfDilutions.Contains(temp_MIC))
                                        {
                                            IfMicHalfDilutionsFound = true;
                                        }
                                    }
                                    break;
                                }
                        }

                        // The scan stops early only when all three flags are set. Otherwise every
                        // column is checked.
                        if (IfDiskDataFound & IfMicDataFound & IfMicHalfDilutionsFound)
                        {
                            // no need to continue looking
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Filter a displayed value list (grid or listbox) against search text, applying word-anchored
        /// case-insensitive prefix matching, preserving highlight/selection.
        /// </summary>
        /// <param name="SearchText">Search text (may be empty if <paramref name="txtSearchBox"/> is used).</param>
        /// <param name="txtSearchBox">Search text box; used when <paramref name="SearchText"/> is empty.</param>
        /// <param name="lstValueList">List to filter (used when <paramref name="dataGrid"/> holds no code list).</param>
        /// <param name="dataGrid">Optional data grid to filter (takes precedence over the listbox).</param>
        public static void SearchValueList(ref string SearchText, ref TextBox txtSearchBox, ref ListBox lstValueList, [System.Runtime.InteropServices.Optional] ref DoubleBufferedDataGridView dataGrid)
        {
            string TheHighlightedValue, TheHighlightedCode;
            List<string> TheOriginalValues;
            List<string> TheFilteredValues;
            bool IsGrid;

            // A grid whose Tag holds a code list takes precedence. The list box is used only when
            // the grid is missing or has no such list.
            if (dataGrid != null && dataGrid.Tag is List<string> TheCodeTableList)
            {
                IsGrid = true;
                if (dataGrid.SelectedRows.Count == 1)
                {
                    // For the grid, the selection is remembered by its code, and the value is set
                    // to null. Exactly one selected row is needed; otherwise both are empty and
                    // nothing is restored.
                    TheHighlightedValue = null;
                    TheHighlightedCode = DatabaseHelper.NullSafeString(dataGrid.SelectedRows[0].Cells[modConfigurationRoutines.CodeTableColumns.Code].Value);
                }
                else
                {
                    TheHighlightedValue = string.Empty;
                    TheHighlightedCode = string.Empty;
                }

                TheOriginalValues = TheCodeTableList;
            }
            else if (lstValueList.Tag is List<string> TheConfigList)
            {
                IsGrid = false;
                if (lstValueList.SelectedItem != null)
                {
                    // For the list box, the selection is remembered by its display text, and the
                    // code is set to null.
                    TheHighlightedValue = lstValueList.SelectedItem.ToString();
                    TheHighlightedCode = null;
                }
                else
                {
                    TheHighlightedValue = string.Empty;
                    TheHighlightedCode = string.Empty;
                }

                TheOriginalValues = TheConfigList;
            }
            else
            {
                // If neither control holds a string list in its Tag, nothing is filtered.
                return;
            }

            if (TheOriginalValues == null)
            {
                return;
            }

            string[] searchTerms;

            // The explicit search text wins. The text box is used only when that text is null or
            // empty.
            if (!string.IsNullOrEmpty(SearchText))
            {
                searchTerms = SearchText.Split(' ');
            }
            else
            {
                searchTerms = txtSearchBox.Text.Split(' ');
            }

            // Consecutive spaces produce empty terms, which are dropped, and repeated words are
            // counted once. A search of only spaces therefore shows the full list.
            searchTerms = searchTerms.Where(searchTerm => !string.IsNullOrEmpty(searchTerm)).Distinct().ToArray();

            if (searchTerms.Count() > 0)
            {
                // filter the original results

                TheFilteredValues = TheOriginalValues.Where(listItemValue =>
                {
                    // Split nested code table items such as MIC test method

                    string[] itemParts = listItemValue.Split('\t');
                    // Each item is split on tabs and then on spaces, so every word of every column
                    // can match.
                    List<string> listItemComponents = new List<string>();

                    foreach (var itemPart in itemParts)
                    {
                        listItemComponents.AddRange(itemPart.Split(' '));
                    }

                    // Only consider items where all search terms match at the beginning of one of the item components

                    return searchTerms.All(searchTerm =>

                        listItemComponents.Any(listComponent => { return (searchTerm.Length <= listComponent.Length) && (string.Compare(listComponent.Substring(0, searchTerm.Length), searchTerm, System.Globalization.CultureInfo.CurrentCulture, System.Globalization.CompareOptions.IgnoreCase | System.Globalization.CompareOptions.IgnoreNonSpace) == 0); })

                    );
                }).ToList();
            }

            else
            {
                // With no terms, the original list is shown unchanged.
                TheFilteredValues = TheOriginalValues;
            }

            if (IsGrid)
            {
                // The grid is refilled through its bound DataTable, which replaces all its rows.
                modConfigurationRoutines.PopulateDataTableWithCodeList((DataTable)dataGrid.DataSource, TheFilteredValues);

                // remove previous selections

                dataGrid.ClearSelection();

                // Restore the highlighted value (if present, and previously selected)

                if (!string.IsNullOrEmpty(TheHighlightedCode))
                {
                    foreach (DataGridViewRow dgRow in dataGrid.Rows)
                    {
                        // The remembered code is compared as an object, with binary text
                        // comparison.
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(dgRow.Cells[modConfigurationRoutines.CodeTableColumns.Code].Value, TheHighlightedCode, false)))
                        {
                            // scroll and select row
                            dgRow.Selected = true;

                            // The restored row is scrolled to the top of the view so it is
                            // visible.
                            dataGrid.FirstDisplayedScrollingRowIndex = dgRow.Index;
                            break;
                        }
                    }
                }
            }
            else
            {
                // Even though not strictly necessary, rebinding the data source allows restoring objects (i.e. KeyValue Pairs) that are otherwise lost

                lstValueList.DataSource = TheFilteredValues;

                // remove previous selections

                lstValueList.SelectedItems.Clear();

                // Restore the highlighted value (if present, and previously selected)

                if (!string.IsNullOrEmpty(TheHighlightedValue) && lstValueList.Items.Contains(TheHighlightedValue))
                {
                    // The selection is restored only when the exact remembered text is still in
                    // the filtered list.
                    lstValueList.SelectedItem = TheHighlightedValue;
                }
                else if (lstValueList.Items.Count > 0)
                {
                    // Selection is cleared again after the list has been rebound.
                    lstValueList.ClearSelected();
                }
            }
        }
    }
}
