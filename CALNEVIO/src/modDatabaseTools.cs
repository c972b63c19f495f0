/*
 * Supports choosing and checking laboratory data files. A file list is read one line at a time.
 * Each line becomes a folder and a file name, which are checked for existence, duplication and
 * valid format, and then appended to parallel path and name arrays and to two parallel list boxes
 * whose items carry the path or name in their Key. Other routines compare a data file's fields
 * with the laboratory's field definitions, normalise typed ages, classify specimen codes, detect
 * disk and MIC columns, map country codes to data-source codes, move list box selections and
 * filter a tagged value list as the user types. Several read shared state from Globals and
 * modAnalysisRoutines, so their results depend on the current laboratory and analysis study.
 */
using AMRIE.Library;
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using TorroTec;
using TorroTec.DataManipulation;
using TorroTec.TorroTec_Resources;
using static Microsoft.VisualBasic.Information;
using Conversions = Microsoft.VisualBasic.CompilerServices.Conversions;
using Operators = Microsoft.VisualBasic.CompilerServices.Operators;
using CalnevioResources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    internal static partial class modDatabaseTools
    {
        private const string ModuleName = "modDatabaseTools";
        private const string IsoCountField = "IsoCount";

        #region "FileList.txt Routines"

        // Checks if the file listed in the FileList.txt file is a valid URL
        // used to check URL addresses
        // May 2015
        public static bool CheckValidFileListFile(string ThePath, string TheName)
        {
            // ThePath and TheName are joined with no separator, so ThePath must already end with
            // one. Only the first non-blank line decides the result, and it is tested as a
            // relative or absolute URI. Blank lines before it are skipped. A file with no
            // non-blank line gives false.
            using (var myTextStream = new StreamReader(ThePath + TheName))
            {
                string myNewLine;
                while (!myTextStream.EndOfStream)
                {
                    myNewLine = myTextStream.ReadLine();
                    // The line is trimmed before its case changes, so a line of only whitespace
                    // counts as blank and is passed over.
                    myNewLine = SmartLowerCase(myNewLine.Trim());
                    if (!string.IsNullOrEmpty(myNewLine))
                    {
                        return Uri.IsWellFormedUriString(myNewLine, UriKind.RelativeOrAbsolute);
                    }
                }

                return false;
            }
        }

        public static bool IsFileAlreadySelected(ListBox analysisPaths, ListBox analysisFileNames, string fileName)
        {
            // Both list boxes are read in step. Item i of analysisPaths holds the folder and item
            // i of analysisFileNames holds the name, each in a Key property read dynamically.
            // Their concatenation is the full path under test, so both boxes must have the same
            // number of items.
            for (int index = 0, loopTo = analysisPaths.Items.Count - 1; index <= loopTo; index++)
            {
                string selectedFile = Conversions.ToString(Operators.AddObject(((dynamic)analysisPaths.Items[index]).Key, ((dynamic)analysisFileNames.Items[index]).Key));
                // Case is ignored by lower-casing both sides with the invariant culture, so
                // "C:\Data\LAB.txt" matches "c:\data\lab.txt". The paths are not otherwise
                // normalised, so two spellings of one folder count as different files.
                if ((selectedFile.ToLowerInvariant() ?? "") == (fileName.ToLowerInvariant() ?? ""))
                {
                    // File already selected
                    return true;
                }
            }

            return false;
        }

        // called from the frmConfigureFileList form when the user selects a new File List file
        // May 2015
        public static bool AddFileListFiles(ref string TheFileName, ref string TheFilePath, string TheDefaultFilePath, ref string[] TheListFilePaths,
            ref string[] TheListFileNames, ref bool IfFillListBox, ref ListBox TheFileNameListBox, ref ListBox TheFilePathListBox,
            ref bool TheCancelReading, ref bool IfDisplayMessages)
        {
            // Each non-blank line of the list names one data file. Every accepted file is appended
            // to TheListFileNames and TheListFilePaths, and also to the two list boxes when
            // IfFillListBox is set. The result is true unless reading was cancelled, and
            // TheCancelReading reports the same state. When IfDisplayMessages is false no prompt
            // appears and every missing, duplicate or invalid file is skipped without stopping the
            // read.
            string FixedRelativeFilePath;
            // used to fix relative paths, removing redundant ".."
            bool DuplicateReadFile;
            MsgBoxResult TempMsg;
            // Reset at the start so a cancel left over from an earlier call cannot end this read.
            TheCancelReading = false;
            using (var myTextStream = new StreamReader(TheFileName + TheFilePath))
            {
                while (!myTextStream.EndOfStream)
                {
                    string labFileName = myTextStream.ReadLine().Trim();
                    string filePath = string.Empty;
                    string fileName = string.Empty;
                    // Lines that are empty after trimming are skipped and add nothing.
                    if (string.IsNullOrEmpty(labFileName)) continue;

                    // A line with a wildcard or a directory separator goes to ExtractFileNamePath
                    // with the fixed default folder, which fills filePath and fileName. A bare
                    // name is taken to sit in the list file's own folder.
                    if (labFileName.Contains("*") || labFileName.Contains(Conversions.ToString(Path.DirectorySeparatorChar)))
                    {
                        // File name contains * or path delimiter
                        // -Remove "." or ".." from path
                        // -Determine whether folders in the path exist
                        FixedRelativeFilePath = FixPathName(TheDefaultFilePath);
                        ExtractFileNamePath(labFileName, ref filePath, ref fileName, FixedRelativeFilePath);
                    }
                    else
                    {
                        // The file to be read is in the same folder as the filelist.txt file
                        filePath = FixPathName(TheDefaultFilePath); // Path To FileList.txt file 
                        fileName = labFileName;                     // File Name; no path 
                    }

                    // A missing file is the first check. Answering Yes moves on to the next line.
                    // Answering No sets the cancel flag and returns false at once, so no later
                    // line is read.
                    if (!File.Exists(filePath + fileName))
                    {
                        // ignore a missing file if user wants to
                        // February 2010
                        string MessageLocationName = CalnevioResources.FileName + " = " + filePath + fileName + "\r\n\r\n" + CalnevioResources.TheFileWasNotFound + "\r\n" + CalnevioResources.DoYouWishToContinueReadingTheFiles;
                        // Short-circuit evaluation means no box is shown when messages are off,
                        // and the missing file is then skipped.
                        if (!IfDisplayMessages || MessageBox.Show(MessageLocationName, CalnevioResources.TheFileWasNotFound, MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            continue;
                        }
                        else
                        {
                            TheCancelReading = true;
                            return false;
                        }
                    }

                    // Duplicates are found only against entries already in the two list boxes, and
                    // a duplicate is never added again.
                    if (IsFileAlreadySelected(TheFilePathListBox, TheFileNameListBox, filePath + fileName))
                    {
                        if (IfDisplayMessages)
                        {
                            MessageBox.Show(CalnevioResources.ThisFileHasAlreadyBeenSelected + "\r\n\r\n" + filePath + fileName);
                        }
                    }
                    else
                    {
                        DuplicateReadFile = false;
                        // FileExists runs as a second check, and its result chooses between the
                        // validity test and the not-found prompt further down.
                        if (FileExists(filePath, fileName, true, ref DuplicateReadFile))
                        {
                            // Only files that pass CheckValidDataFile reach the arrays and list
                            // boxes; any other file leads to the prompt in the else branch.
                            var errMessage = "";
                            // The file exists
                            if (CheckValidDataFile(filePath, fileName, ref errMessage))
                            {
                                // Test to see if it's a correct CALNEVIO file
                                Array.Resize(ref TheListFileNames, UBound(TheListFileNames, 1) + 1 + 1);
                                // Both arrays grow together and the new last slot is filled, so
                                // index k names the same file in both. UBound + 1 + 1 is the new
                                // length: with UBound 0 the array becomes length 2 and index 1
                                // receives the new file.
                                Array.Resize(ref TheListFilePaths, UBound(TheListFilePaths, 1) + 1 + 1);
                                TheListFileNames[UBound(TheListFileNames, 1)] = fileName;
                                TheListFilePaths[UBound(TheListFilePaths, 1)] = filePath;
                                if (IfFillListBox)
                                {
                                    // Each item is a KeyValuePair whose Key and Value are the same
                                    // string. DisplayMember "Key" shows it, and
                                    // IsFileAlreadySelected reads that same Key. Selecting the
                                    // last name highlights the file just added.
                                    TheFileNameListBox.Items.Add(new KeyValuePair<string, string>(fileName, fileName));
                                    TheFileNameListBox.DisplayMember = "Key";
                                    TheFileNameListBox.SelectedIndex = TheFileNameListBox.Items.Count - 1;
                                    TheFilePathListBox.Items.Add(new KeyValuePair<string, string>(filePath, filePath));
                                    TheFilePathListBox.DisplayMember = "Key";
                                }
                            }     // Correct CALNEVIO format
                            else
                            {
                                if (IfDisplayMessages)
                                {
                                    // Yes leaves the cancel flag clear and reading goes on. No
                                    // sets it, and the loop ends at the check below. A Yes/No box
                                    // can return nothing else.
                                    TempMsg = Interaction.MsgBox(CalnevioResources.FileName + " = " + filePath + fileName + "\r" + "\r" + CalnevioResources.ThisIsNotAValidCALNEVIODataFile + "\r" + CalnevioResources.DoYouWantToContinueReadingTheDataFiles, MsgBoxStyle.YesNo);
                                    switch (TempMsg)
                                    {
                                        case MsgBoxResult.Yes: // Go Ahead With Reading
                                            {
                                                TheCancelReading = false;
                                                break;
                                            }

                                        case MsgBoxResult.No: // Do Not Read File Coordinates Or Data
                                            {
                                                TheCancelReading = true;
                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    // Without messages an invalid file is simply left out and
                                    // reading continues with the next line.
                                    TheCancelReading = false;
                                }
                            }
                        }     // IfFileExists
                        else
                        {
                            // ERROR, THE FILE DOES NOT EXIST
                            // make sure the path and file name are not too long to fit into message box
                            filePath = Strings.Left(filePath, 255);
                            fileName = Strings.Left(fileName, 255);
                            if (IfDisplayMessages)
                            {
                                // Same Yes/No handling as for an invalid file, but shown when
                                // FileExists reported the file as absent.
                                TempMsg = Interaction.MsgBox(CalnevioResources.FileName + " = " + filePath + fileName + "\r" + "\r" + CalnevioResources.TheFileWasNotFound + "\r" + CalnevioResources.DoYouWantToContinueReadingTheDataFiles, MsgBoxStyle.YesNo);
                                switch (TempMsg)
                                {
                                    case MsgBoxResult.Yes: // Go Ahead With Reading
                                        {
                                            TheCancelReading = false;
                                            break;
                                        }

                                    case MsgBoxResult.No: // Do Not Read File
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

                        // A No from either prompt ends the loop here, and the method then returns
                        // false.
                        if (TheCancelReading)
                        {
                            break;
                        }
                    }     // IsFileAlreadySelected
                }
            }

            // Also true when the list was read to its end with every file skipped, so a true
            // result does not mean any file was added.
            return !TheCancelReading;
        }


        private static TorroTec.Hashing s_userProvidedSaltHasher;
        #endregion

        #region Listbox/Datagrid View movement
        // May 2015
        public static bool ResetList(int thePosition, ref ListBox lstBox)
        {
            // Moves every selected item one place up (thePosition -1) or down (+1) and keeps it
            // selected. With nothing selected, or any other thePosition, it returns false and
            // changes nothing.
            if (lstBox.SelectedItem == null || lstBox.SelectedIndex < 0 || !new[] { -1, 1 }.Contains(thePosition))
                return false;
            // The indices are copied first because removing and inserting items changes
            // SelectedIndices while the loop runs.
            var itemOrder = new List<int>();
            foreach (var selectedIndex in lstBox.SelectedIndices)
                itemOrder.Add((int)selectedIndex);
            // Moving down, items are handled from the bottom up so each one's target slot is freed
            // first. Example: items 2 and 3 of 5 selected, moving down. Item 3 goes to 4, then
            // item 2 goes to the freed 3. In top-down order, 2 would find 3 still selected and
            // stay put.
            if ((int)thePosition == 1)
            {
                itemOrder.Reverse();
            }

            foreach (int selectedIndex in itemOrder)
            {
                int newIndex = selectedIndex + thePosition;
                // No item moves past either end or onto a slot held by another selected item. A
                // selected block at an edge therefore stays where it is as a whole: with items 3
                // and 4 of 5 selected, moving down changes nothing.
                if (newIndex >= 0 && newIndex < lstBox.Items.Count && !lstBox.SelectedIndices.Contains(newIndex))
                {
                    var item = lstBox.Items[selectedIndex];
                    lstBox.Items.Remove(item);
                    lstBox.Items.Insert(newIndex, item);
                    lstBox.SetSelected(newIndex, true);
                }
            }

            return true;
        }
        #endregion

        #region "CALNEVIO FILE TOOLS"
        // Finds the fields in a data file that do not reside in the lab files, & vice versa
        // March 2008
        public static bool FindFileDifferences(ref DataField[] labDataFields, ref string TheDataFilePath, ref string TheDataFileName, ref DataField[] dataFileFields,
            ref int[] TheDataFileMissingLabField, ref int[] TheLabMissingDataFileField, ref int[,] TheDifferentFieldLengths, ref bool SameSequence)
        {
            // Set local variables
            int DataFileFieldsLength = 0;
            // loop variables
            int Counter;
            int Count2;
            int Counter1;
            int Counter2;
            int Counter3;

            // Fills dataFileFields with the data file's structure, then compares it by name with
            // labDataFields in two passes. Lab fields are read from index 1. Each output array
            // keeps its entries from index 1 and leaves index 0 unused.
            ManipulationLibrary.GetFileStructure(TheDataFilePath, TheDataFileName, ref dataFileFields, ref DataFileFieldsLength, labDataFields);
            Counter1 = 0;
            Counter2 = 0;
            Counter3 = 0;
            // The outputs start at worst-case sizes and are trimmed at the end.
            // TheLabMissingDataFileField collects data-file indices with no lab match.
            // TheDataFileMissingLabField collects lab indices absent from the data file.
            // TheDifferentFieldLengths holds, per column, a data-file index in row 0 and the
            // matching lab index in row 1.
            TheLabMissingDataFileField = new int[Enumerable.Count(dataFileFields) + 1];
            TheDataFileMissingLabField = new int[UBound(labDataFields, 1) + 1];
            TheDifferentFieldLengths = new int[2, Enumerable.Count(dataFileFields) + 1];
            SameSequence = true;
            {
                int loopTo = Enumerable.Count(dataFileFields) - 1;
                for (Counter = 1; Counter <= loopTo; Counter++)
                {
                    bool add = false;
                    // Names at the same position are compared only while the lab list reaches that
                    // position. After the first mismatch SameSequence stays false and no further
                    // positions are compared.
                    if (Counter <= UBound(labDataFields, 1) & SameSequence)
                    {
                        if ((dataFileFields[Counter].dbName ?? "") != (labDataFields[Counter].dbName ?? ""))
                        {
                            SameSequence = false;
                        }
                    }
                    int loopTo1 = UBound(labDataFields, 1);
                    // Searches the lab fields for the first one with the same name as the current
                    // data-file field; the first match ends the search.
                    for (Count2 = 1; Count2 <= loopTo1; Count2++)
                    {
                        if ((dataFileFields[Counter].dbName ?? "") == (labDataFields[Count2].dbName ?? ""))
                        {
                            add = true;
                            // A length of int.MaxValue marks a field whose length is never
                            // compared.
                            if (dataFileFields[Counter].dbLength == int.MaxValue)
                            {
                                // bypass length check for MEMO data
                                // developed for Turkey 19-JULY-2006
                                break;
                            }

                            else if ((dataFileFields[Counter].dbType ?? "") != (FieldTypes.Date_ ?? "") && dataFileFields[Counter].dbLength != labDataFields[Count2].dbLength)
                            {
                                // Date fields are exempt from the length test. For other
                                // same-named fields of unequal length the pair is recorded.
                                // Example: data field 5 and lab field 7, both named X with lengths
                                // 20 and 10, put 5 and 7 into column Counter3.
                                Counter3 = (int)(Counter3 + 1d);
                                TheDifferentFieldLengths[0, Counter3] = Counter;
                                TheDifferentFieldLengths[1, Counter3] = Count2;
                                break;
                            }

                            break;
                        }

                        else if ((dataFileFields[Counter].dbName ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))
                        {
                            // outside lab file data field list
                            add = true;
                            break; // dataFileFields list has reached the RowID field, do not read
                        }
                    }

                    // A data-file field that matched no lab field, and is not the row index
                    // column, is recorded as missing from the lab definition.
                    if (!add)
                    {
                        // Counter value goes in Lab database
                        Counter1 = (int)(Counter1 + 1d);
                        TheLabMissingDataFileField[Counter1] = Counter;
                    }
                }
            }

            // The reverse pass searches every data-file field, from index 0, for each lab field by
            // name. Lab fields never found are recorded.
            int loopTo2 = UBound(labDataFields, 1);
            for (Count2 = 1; Count2 <= loopTo2; Count2++)
            {
                bool add = false;
                int loopTo3 = Enumerable.Count(dataFileFields) - 1;
                for (Counter = 0; Counter <= loopTo3; Counter++)
                {
                    if ((labDataFields[Count2].dbName ?? "") == (dataFileFields[Counter].dbName ?? ""))
                    {
                        add = true;
                        break;
                    }
                }

                if (!add)
                {
                    // Count2 value goes in CALNEVIO database
                    Counter2 = (int)(Counter2 + 1d);
                    TheDataFileMissingLabField[Counter2] = Count2;
                }
            }

            // After trimming, UBound equals the number of entries recorded. When nothing was
            // found, each array has length 1 and holds only the unused slot 0.
            Array.Resize(ref TheLabMissingDataFileField, Counter1 + 1);
            Array.Resize(ref TheDataFileMissingLabField, Counter2 + 1);

            // Resize preserves the upper loopTo bounds of a multi-dimensional Array, but not the lower bounds
            int[,] b = TheDifferentFieldLengths;
            // Array.Copy treats a two-dimensional array as flat row-major storage, so the two rows
            // are copied separately. Each copy starts at row index times row length. Example: old
            // row length 6 and Counter3 = 2. Row 0 copies elements 0–2 from offset 0, and row 1
            // copies from offset 6 to offset 3.
            TheDifferentFieldLengths = new int[2, Counter3 + 1];
            if (!(b is null))
            {
                for (int i = 0; i <= (b.Length / b.GetLength(1)) - 1; i++)
                    Array.Copy(b, i * b.GetLength(1), TheDifferentFieldLengths, i * TheDifferentFieldLengths.GetLength(1), Math.Min(b.GetLength(1), TheDifferentFieldLengths.GetLength(1)));
            }
            // True when any field is missing on either side or differs in length. A change of
            // order alone leaves SameSequence false but does not make the result true.
            return Counter2 > 0 || Counter1 > 0 || Counter3 > 0;
        }
        #endregion

        #region "FILTERING DATA & DATA TOOLS"

        #region "FILTER - AGE"
        /// <summary>
        /// Built once on first use and then reused. It accepts digits alone or digits followed by
        /// exactly one of AgeCodes.AllCodes, ignoring case and anchored at both ends; the empty
        /// alternative is what lets bare digits through.
        /// </summary>
        static Regex s_myValidAgePattern;

        private static Regex ValidAgePattern
        {
            get
            {
                if (s_myValidAgePattern == null)
                {
                    s_myValidAgePattern = new Regex(string.Format(@"^\d+(|{0})$", string.Join("|", AgeCodes.AllCodes)), RegexOptions.IgnoreCase | RegexOptions.Compiled);
                }
                return s_myValidAgePattern;
            }
        }

        static Regex s_myNumericAgeOnly;
        /// <summary>
        /// Matches a string made only of digits, the case in which no unit code was typed.
        /// </summary>
        private static Regex NumericAgeOnly
        {
            get
            {
                if (s_myNumericAgeOnly == null)
                {
                    s_myNumericAgeOnly = new Regex(@"^\d+$", RegexOptions.IgnoreCase | RegexOptions.Compiled);
                }
                return s_myNumericAgeOnly;
            }
        }

        // Accepted formats "x", "x_", "xxx", "xxx_", "xxxy"
        // May 2015
        public static bool CheckValidAge(ref string ageInputString)
        {
            // On success, ageInputString is replaced by the text from AgeCodes.FormatNumericAge
            // and the result is true. Otherwise the input is left unchanged and the result is
            // false, which includes null, empty or whitespace input. A bare number counts as
            // years: "45" is formatted with 45 and "y". With a code, only the last character is
            // taken as the unit, lower-cased, and the rest is parsed. A digit string beyond int
            // range gives false.
            if (!string.IsNullOrWhiteSpace(ageInputString) && ValidAgePattern.IsMatch(ageInputString))
            {
                int numericAgeValue;
                var unitCode = "y";
                if (NumericAgeOnly.IsMatch(ageInputString))
                {
                    if (!int.TryParse(ageInputString, out numericAgeValue))
                        return false;
                }
                else
                {
                    // separate the unit type and the numeric value
                    unitCode = Enumerable.Last(ageInputString).ToString().NullSafeLowerInvariant();
                    string numericAgeString = ageInputString.Substring(0, ageInputString.Length - 1);
                    if (!int.TryParse(numericAgeString, out numericAgeValue))
                        return false;
                }
                string formattedAge = AgeCodes.FormatNumericAge(numericAgeValue, unitCode);
                // An empty result from FormatNumericAge counts as rejection, so the typed age is
                // kept and false is returned.
                if (!string.IsNullOrEmpty(formattedAge))
                {
                    ageInputString = formattedAge;
                    return true;
                }
            }
            return false;
        }
        #endregion

        #region Filter List Code Tools

        public static string GetIsolateRecordsetName()
        {
            // The base name comes from the current study. AdjustOutputRecordsetName then derives
            // the actual name from it and the current analysis-file and organism iteration
            // numbers, which it receives by reference. A study not listed returns an empty string.
            // The ResistanceProfiles case also resets m1_AnalysisSummaryRowVariable1 to -1.
            // ClusterAlerts chooses profiles or isolates by m1_ClusterAlertsNeedsProfiles.
            string outputRecordset = string.Empty;
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        string recordsetName = "ProfileListing";
                        outputRecordset = modAnalysisRoutines.AdjustOutputRecordsetName(ref recordsetName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);
                        modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 = -1;
                        break;
                    }

                case AnalysisStudyTypes.EuropePilot:
                case AnalysisStudyTypes.SKINTEST:
                    {
                        string recordsetName = "IsolateListing";
                        outputRecordset = modAnalysisRoutines.AdjustOutputRecordsetName(ref recordsetName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);
                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        if (modAnalysisRoutines.m1_ClusterAlertsNeedsProfiles)
                        {
                            string recordsetName = "ProfileListing";
                            outputRecordset = modAnalysisRoutines.AdjustOutputRecordsetName(ref recordsetName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);
                        }

                        else
                        {
                            // orgs only, no profiles
                            string recordsetName = "IsolateListing";
                            outputRecordset = modAnalysisRoutines.AdjustOutputRecordsetName(ref recordsetName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);
                        }
                        break;
                    }
            }
            return outputRecordset;
        }
        #endregion

        #region "EARS-NET DATA SOURCE (STEPS 2/3)"
        // gets the source code reflecting both the receiving country & a specific laboratory
        // assigned by the receiving country
        // the number added to the country code is based on the historical order of originally joining
        // May 2006
        public static string GetEARS_NetDataSource(string TheIsoCountryCode)
        {
            // Matching is exact and case-sensitive. "AT" gives "AT-EARSS", but "at" falls through
            // to the default and gives "atTESTDS", with no hyphen. Every listed code returns a
            // fixed string from the switch.
            string retVal;
            // added code on May 17, 2011
            switch (TheIsoCountryCode ?? "")
            {
                // UPDATED WITH INTERIM DATA SOURCE CODES FOR COUNTRIES NOT YET SENDING DATA - 24-AUG-2015
                // European region
                case "AT":
                    {
                        // Austria
                        retVal = "AT-EARSS";
                        break;
                    }

                case "BE":
                    {
                        // Belgium
                        retVal = "BE-NSIH_AMR";
                        break;
                    }

                case "BG":
                    {
                        // Bulgaria
                        retVal = "BG-AMR";
                        break;
                    }

                case "CY":
                    {
                        // Cyprus
                        retVal = "CY-EARSS";
                        break;
                    }

                case "CZ":
                    {
                        // Czech Republic
                        retVal = "CZ-EARS";
                        break;
                    }

                case "DE":
                    {
                        // Germany
                        retVal = "DE-ARS";
                        break;
                    }

                case "DK":
                    {
                        // Denmark
                        retVal = "DK-DANMAP";
                        break;
                    }

                case "EE":
                    {
                        // Estonia
                        retVal = "EE-AMR";
                        break;
                    }

                // Both two-letter forms map to the same data-source code.
                case "EL":
                case "GR":
                    {
                        // Greece
                        retVal = "EL-AMR";
                        break;
                    }

                case "ES":
                    {
                        // Spain
                        retVal = "ES-AMR";
                        break;
                    }

                case "FI":
                    {
                        // Finland
                        retVal = "FI-FINRES";
                        break;
                    }

                case "FR":
                    {
                        // France
                        retVal = "FR-ONERBA";
                        break;
                    }

                case "HR":
                    {
                        // Croatia
                        retVal = "HR-AMR";
                        break;
                    }

                case "HU":
                    {
                        // Hungary
                        retVal = "HU-ANTIBIOTIC_RESISTANCE";
                        break;
                    }

                case "IE":
                    {
                        // Ireland
                        retVal = "IE-EARS-Net";
                        break;
                    }

                case "IS":
                    {
                        // Iceland
                        retVal = "IS-AMR";
                        break;
                    }

                case "IT":
                    {
                        // Italy
                        retVal = "IT-ARISS";
                        break;
                    }

                case "LT":
                    {
                        // Lithuania
                        retVal = "LT-National_Laboratory";
                        break;
                    }

                case "LU":
                    {
                        // Luxembourg
                        retVal = "LU-AMR";
                        break;
                    }

                case "LV":
                    {
                        // Latvia
                        retVal = "LV-AMR";
                        break;
                    }

                case "MT":
                    {
                        // Malta
                        retVal = "MT-MDH-ICU";
                        break;
                    }

                case "NL":
                    {
                        // Netherlands
                        retVal = "NL-AMR";
                        break;
                    }

                case "NO":
                    {
                        // Norway
                        retVal = "NO-NORM";
                        break;
                    }

                case "PL":
                    {
                        // Poland
                        retVal = "PL-AMR";
                        break;
                    }

                case "PT":
                    {
                        // Portugal
                        retVal = "PT-AMR";
                        break;
                    }

                case "RO":
                    {
                        // Romania
                        retVal = "RO-RNSSy";
                        break;
                    }

                case "SE":
                    {
                        // Sweden
                        retVal = "SE-SMI-AMR";
                        break;
                    }

                case "SI":
                    {
                        // Slovenia
                        retVal = "SI-AMR";
                        break;
                    }

                case "UK":
                    {
                        // United Kingdom
                        retVal = "UK-AMR";
                        break;
                    }

                case "AM":
                    {
                        // Eastern European & Central Asia Region
                        // Armenia
                        retVal = "AM-AMR";
                        break;
                    }

                case "AZ":
                    {
                        // Azerbaijan
                        retVal = "AZ-AMR";
                        break;
                    }

                case "BY":
                    {
                        // Belarus
                        retVal = "BY-AMR";
                        break;
                    }

                case "GE":
                    {
                        // Georgia
                        retVal = "GE-AMR";
                        break;
                    }

                case "KZ":
                    {
                        // Kazakhstan
                        retVal = "KZ-AMR";
                        break;
                    }

                case "KG":
                    {
                        // Kyrgyzstan
                        retVal = "KG-AMR";
                        break;
                    }

                case "MD":
                    {
                        // Moldova
                        retVal = "MD-AMR";
                        break;
                    }

                case "RU":
                    {
                        // Russian Federation
                        retVal = "RU-AMR";
                        break;
                    }

                case "TJ":
                    {
                        // Tajikistan
                        retVal = "TJ-AMR";
                        break;
                    }

                case "TM":
                    {
                        // Turkmenistan
                        retVal = "TM-AMR";
                        break;
                    }

                case "UA":
                    {
                        // Ukraine
                        retVal = "UA-AMR";
                        break;
                    }

                case "UZ":
                    {
                        // Uzbekistan
                        retVal = "UZ-AMR";
                        break;
                    }

                case "AL":
                    {
                        // Albania
                        retVal = "AL-AMR";
                        break;
                    }

                case "BA":
                    {
                        // Bosnia and Herzegovina
                        retVal = "BA-AMR";
                        break;
                    }

                case "MK":
                    {
                        // Macedonia
                        retVal = "MK-AMR";
                        break;
                    }

                case "ME":
                    {
                        // Montenegro
                        retVal = "ME-AMR";
                        break;
                    }

                case "RS":
                    {
                        // Serbia
                        retVal = "RS-AMR";
                        break;
                    }

                // Other countries (these countries are not parties of ECDC)
                // but contribute to EARS-Net
                case "IL":
                    {
                        // Israel
                        retVal = "IL-AMR";
                        break;
                    }

                case "CH":
                    {
                        // Switzerland
                        retVal = "CH-AMR";
                        break;
                    }

                default:
                    {
                        // A null code is switched as an empty string, so both null and empty reach
                        // this branch and give "UNK".
                        if (string.IsNullOrEmpty(TheIsoCountryCode))
                        {
                            return "UNK";
                        }
                        else
                        {
                            return TheIsoCountryCode + "TESTDS";
                        }
                    }
            }

            return retVal;
        }
        #endregion

        #region "GENERIC FILE ROUTINES"
        public static bool IsDirectory(ref string TheTestPath)
        {
            // True only for an existing directory. A path naming an existing file, or nothing at
            // all, gives false.
            return Directory.Exists(TheTestPath);
        }
        #endregion

        #region "DATA VERIFICATION, EDITING & SEARCH ROUTINS"

        #region "URINE LAB DATA VALIDATION"
        // verify if the test specimen is from a urine lab
        // The urine lab specimen content codes & others
        // CHECK - code 89 is being used in the Netherlands to identify formed feces
        // April 2007
        public static bool IsUrine(ref string TheCodeNumber)
        {
            bool ResultCheck;
            // Val reads only the leading numeric part of the text. "11abc" gives 11. Text with no
            // leading number gives 0, which is not in the list, so the result is false.
            var TheCode = Conversion.Val(TheCodeNumber);
            // Only these fixed codes count as urine for every laboratory. Code 10 counts too
            // unless the current laboratory's country code is "ARG"; an unset country code is
            // compared as an empty string, so code 10 counts as urine.
            if (TheCode == 11d || TheCode == 78d || TheCode == 59d || TheCode == 108d || TheCode == 79d || TheCode == 130d || TheCode == 131d || TheCode == 80d || TheCode == 132d)
            {
                ResultCheck = true;
            }
            else if (TheCode == 10d)
            {
                // code 10 is valid source code for two reasons
                // 1) mistakenly used as the specimen content code for urine (old codes)
                ResultCheck = (Globals.Laboratory.CountryCode ?? "") != "ARG";
            }
            else
            {
                ResultCheck = false;
            }

            return ResultCheck;
        }


        #endregion
        #region "DATA VERIFICATION & EDITING ROUTINES"
        // Looks for data in disk & MIC measurements
        // March 2010
        public static void LookForDiskMicData(ref DataField[] TheDataFields, ref bool[] TheColumnHasData, ref bool IfDiskDataFound, ref bool IfMicDataFound, ref bool IfMicHalfDilutionsFound)
        {
            // Only the RIS, INCTest and Campylobacter studies run the scan. For any other study
            // the three ref flags are left exactly as the caller passed them. TheColumnHasData is
            // indexed in step with TheDataFields, from 1, and only columns marked as holding data
            // can set a flag.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                case AnalysisStudyTypes.INCTest:
                case AnalysisStudyTypes.Campylobacter:
                    {
                        IfDiskDataFound = false;
                        IfMicDataFound = false;
                        IfMicHalfDilutionsFound = false;
                        int loopTo = UBound(TheDataFields, 1);
                        for (var Counter = 1; Counter <= loopTo; Counter++)
                        {
                            // Fields are classified by the first four characters of their name,
                            // upper-cased. "ZONE" marks a disk column and "MIC_" marks an MIC
                            // column; any other name is ignored.
                            switch (Strings.Left(TheDataFields[Counter].dbName, 4).NullSafeUpperInvariant() ?? "")
                            {
                                case "ZONE":
                                    {
                                        if (TheColumnHasData[Counter])
                                        {
                                            IfDiskDataFound = true;
                                        }

                                        break;
                                    }

                                case "MIC_":
                                    {
                                        if (TheColumnHasData[Counter])
                                        {
                                            IfMicDataFound = true;
                                            // Found MIC data column
                                            float TestMIC = (float)Conversion.Val(Strings.Mid(TheDataFields[Counter].dbName, 5));
                                            if (MicHalfDilutions.Contains(TestMIC))
                                            {
                                                // Found 1/2 dilution MIC data column
                                                IfMicHalfDilutionsFound = true;
                                            }
                                        }

                                        break;
                                    }
                            }

                            // Once all three flags are set no later column can change them, so the
                            // scan stops early.
                            if (IfDiskDataFound & IfMicDataFound & IfMicHalfDilutionsFound)
                                break;
                        }
                    }

                    break;
            }
        }
        #endregion
        #endregion
        #region "SEARCHING ROUTINES"
        // This is attached to the keypress event on txtSearchBox control
        // 
        // It will search as you type
        // The list of strings to search must be stored in lstValueList.tag
        // Beware, dataGrid is an optional parameter and will not work with list boxes (for now)
        // dataGrid.tag must be a list of strings to search
        // May 2015
        public static void SearchValueList(ref string SearchText, ref TextBox txtSearchBox, ref ListBox lstValueList, [Optional] ref DoubleBufferedDataGridView dataGrid)
        {
            string selectedValue; string[] searchTerms;
            bool searchingDataGrid;
            List<string> valueListToSearch;
            // The grid is searched when one is passed and its Tag is a List<string>. Otherwise the
            // list box Tag must be a List<string>; if it is not, the method returns without
            // change. The value selected before filtering is kept so it can be reselected
            // afterwards.
            var gridTag = dataGrid != null ? dataGrid.Tag as List<string> : null;
            if (gridTag != null)
            {
                searchingDataGrid = true;
                if (dataGrid.SelectedRows.Count == 1)
                {
                    // A grid selection is remembered only when exactly one row is selected, and
                    // the value is read from its Code column.
                    selectedValue = DatabaseHelper.NullSafeString(dataGrid.SelectedRows[0].Cells[modConfigurationRoutines.CodeTableColumns.Code].Value);
                }
                else
                {
                    selectedValue = string.Empty;
                }

                valueListToSearch = gridTag;
            }
            else if (lstValueList.Tag != null)
            {
                var theTag = lstValueList.Tag as List<string>;
                if (theTag != null)
                {
                    searchingDataGrid = false;
                    if (lstValueList.SelectedItem != null)
                    {
                        selectedValue = lstValueList.SelectedItem.ToString();
                    }
                    else
                    {
                        selectedValue = string.Empty;
                    }

                    valueListToSearch = theTag;
                }
                else
                {
                    return;
                }
            }
            else
            {
                // lstValueList isn't set up, do nothing
                return;
            }

            if (valueListToSearch != null)
            {
                if (!string.IsNullOrEmpty(SearchText))
                {
                    // A non-empty SearchText takes priority over the text box. The text is split
                    // on single spaces, and empty pieces and repeated terms are then removed.
                    searchTerms = SearchText.Split(' ');
                }
                else
                {
                    searchTerms = txtSearchBox.Text.Split(' ');
                }
                // remove multiple spaces
                searchTerms = searchTerms.Where(searchTerm => !string.IsNullOrEmpty(searchTerm)).Distinct().ToArray();
                List<string> filteredValueList;
                // Each item is split on tabs and then on spaces into words. An item passes when
                // every term is the start of some word, in any order. The comparison ignores case
                // and non-spacing marks under the current culture. Example: "esch co" matches
                // "Escherichia coli", but "coli x" does not, because no word starts with "x".
                if (searchTerms.Count() > 0)
                {
                    char delimiter = "\t".First();
                    filteredValueList = valueListToSearch.Where(listItemValue =>
                    {
                        string[] listItemSegments = listItemValue.Split(delimiter);
                        var listItemComponents = new List<string>();
                        foreach (string segment in listItemSegments)
                            listItemComponents.AddRange(segment.Split(' '));
                        return searchTerms.All(searchTerm =>
                        {
                            return listItemComponents.Any(listComponent =>
                            {
                                // A term longer than the word cannot be its prefix. This guard
                                // also keeps Substring within the word's length.
                                if (searchTerm.Length <= listComponent.Length)
                                {
                                    string listComponentHead = listComponent.Substring(0, searchTerm.Length);
                                    return (string.Compare(listComponentHead, searchTerm, CultureInfo.CurrentCulture, CompareOptions.IgnoreNonSpace | CompareOptions.IgnoreCase) == 0);
                                }
                                else
                                {
                                    return false;
                                }
                            });
                        });
                    }).ToList();
                }
                else
                {
                    // With no terms the whole list is shown again, undoing any earlier filter.
                    filteredValueList = valueListToSearch;
                }
                if (searchingDataGrid)
                {
                    // The grid's DataSource must be a DataTable, which
                    // PopulateDataTableWithCodeList refills from the filtered list. The selection
                    // is then cleared, and the earlier code is reselected and scrolled into view
                    // only if it survived the filter. The match is an object comparison with the
                    // text flag false.
                    var dataGridView = (DataTable)dataGrid.DataSource;
                    modConfigurationRoutines.PopulateDataTableWithCodeList(dataGridView, filteredValueList);
                    dataGrid.ClearSelection();
                    if (!string.IsNullOrEmpty(selectedValue))
                    {
                        foreach (DataGridViewRow row in dataGrid.Rows)
                        {
                            if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(row.Cells[modConfigurationRoutines.CodeTableColumns.Code].Value, selectedValue, false)))
                            {
                                row.Selected = true;
                                dataGrid.FirstDisplayedScrollingRowIndex = row.Index;
                                break;
                            }
                        }
                    }
                }
                else
                {
                    // Assigning DataSource rebinds the list box to the filtered list. The earlier
                    // value is reselected only if it is still present; otherwise nothing is left
                    // selected.
                    lstValueList.DataSource = filteredValueList;
                    lstValueList.SelectedItems.Clear();
                    if (!string.IsNullOrEmpty(selectedValue) && lstValueList.Items.Contains(selectedValue))
                        lstValueList.SelectedItem = selectedValue;
                    else if (lstValueList.Items.Count > 0)
                        lstValueList.ClearSelected();
                }
            }
        }
        #endregion
        #endregion

    }
}
