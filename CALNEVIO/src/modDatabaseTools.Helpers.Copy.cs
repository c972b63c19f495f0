using System;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

// Ignore Spelling: OleDb, dbLength

namespace CALNEVIO
{
    internal static partial class modDatabaseTools
    {
        #region Static Methods

        //****************************************************************
        // ValidateDBaseFieldName
        //****************************************************************
        // To validate a field name if it needs formatting to make it a valid field name in dBASE.
        //
        // Invalid characters for a dBASE database field name are cannot contain the following:
        // 	- Period
        // 	- Dash
        // 	- Comma
        //	- Question mark
        //	- Space
        //	- Less than
        // 	- Greater than
        //	- Equal to
        //	- Anything non alphanumeric(Excluding underscore)
        // 	- The field name cannot be longer than 10 characters
        //  - A Field cannot start with a numeral
        //  - ø is invalid (used in the Turkish language db)
        //  - æ is invalid (used in the Turkish language db)
        public static string ValidateDBaseFieldName(string TheOriginalName)
        {
            // Outer spaces are trimmed first, so only inner spaces become underscores.
            TheOriginalName = TheOriginalName.Trim();

            // search for '-'
            TheOriginalName = TheOriginalName.Replace("-", "_");

            // search for '.'
            TheOriginalName = TheOriginalName.Replace(".", "_");

            // search for ','
            TheOriginalName = TheOriginalName.Replace(",", "_");

            // search for '?'
            TheOriginalName = TheOriginalName.Replace("?", "_");

            // search for ' '
            TheOriginalName = TheOriginalName.Replace(" ", "_");

            // search for '>'
            TheOriginalName = TheOriginalName.Replace(">", "_");

            // search for '<'
            TheOriginalName = TheOriginalName.Replace("<", "_");

            // search for '='
            TheOriginalName = TheOriginalName.Replace("=", "_");

            // These letters are swapped for plain Latin ones because they would not be accepted in
            // a dBASE field name.
            TheOriginalName = TheOriginalName.Replace("ø", "o");
            TheOriginalName = TheOriginalName.Replace("Ø", "O");
            TheOriginalName = TheOriginalName.Replace("æ", "a");
            TheOriginalName = TheOriginalName.Replace("Æ", "A");

            // A Field cannot start with a numeral
            if (Conversion.Val(Strings.Left(TheOriginalName, 1)) > (double)0)
            {
                // This replaces the first character in place, so the length stays the same.
                StringType.MidStmtStr(ref TheOriginalName, 1, 1, "_");
            }

            // Validate the length of the field - and advise user if the Field has been truncated
            if (TheOriginalName.Length > 10)
            {
                modMiscellaneous.WarningMsg(
                    $"The field name is too long and will be shortened.\r\n{TheOriginalName} --> {Strings.Left(TheOriginalName, 10)}", "");
                TheOriginalName = Strings.Left(TheOriginalName, 10);
            }

            // Smart process the Field
            return modDatabaseTools.SmartUpperCase(TheOriginalName);
        }

        /// <summary>
        /// The path is split at the last separator. A path ending in a separator has no file name
        /// and is rejected.
        /// </summary>
        public static bool IsValidFileName(string fullPath)
        {
            // check full path for invalid characters
            if (fullPath.Contains(Path.DirectorySeparatorChar.ToString()))
            {
                if (fullPath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    return false;
                }
                else
                {
                    var filePath = fullPath.Substring(0, fullPath.LastIndexOf(Path.DirectorySeparatorChar) + 1);
                    var fileName = fullPath.Substring(fullPath.LastIndexOf(Path.DirectorySeparatorChar) + 1);
                    return IsValidFileName(filePath, fileName);
                }
            }
            else
            {
                return IsValidFileName(string.Empty, fullPath);
            }
        }

        //****************************************************************
        // IsValidFileName
        //****************************************************************
        //
        // https://learn.microsoft.com/en-us/dotnet/api/system.io.path.getinvalidfilenamechars?view=netframework-4.8.1#remarks
        public static bool IsValidFileName(string filePath, string fileName)
        {
            // The directory part is checked against invalid path characters and the name part
            // against invalid file name characters. The separator is excluded from the name check.
            // An entirely blank combination is rejected.
            return !(string.IsNullOrWhiteSpace(filePath + fileName)
                                || Path.GetInvalidPathChars().Any(c => filePath.Contains(c.ToString()))
                                || Path.GetInvalidFileNameChars().Except([Path.DirectorySeparatorChar]).Any(c => fileName.Contains(c.ToString())));
        }
        public static bool FileExists(string FilePath, string FileName, bool GiveMessage, ref bool InvalidFilename)
        {
            // Verify that the FilePath and FileName combination is valid
            InvalidFilename = !IsValidFileName(FilePath, FileName);
            // An invalid name reports false without touching the disk. The ref flag lets callers
            // tell an invalid name apart from a missing file.
            if (InvalidFilename)
            {
                if (GiveMessage && !Globals.s_batchMode)
                {
                    _ = MessageBox.Show(
                            TorroTec.TorroTec_Resources.Resources.FileName + ":  " + FilePath + FileName + "\r\n\r\n" +
                            TorroTec.TorroTec_Resources.Resources.ThisIsNotAValidFileName);
                }

                return false;
            }

            // Test if the file exists
            bool returnValue = File.Exists(FilePath + FileName);
            return returnValue;
        }

        public static string HashString(string input, int outputLength, int specimenTypeNumber, string salt, bool includeUnderscores = true, bool hexadecimalOutput = false)
        {
            // Empty input, reference strain identifiers starting with ATCC or NCTC (in any case),
            // and specimen type 99 are returned unhashed. Every other input is replaced by its
            // salted hash.
            if (
                string.IsNullOrEmpty(input)
                ||
                (
                input.Length >= 4
                &&
                (
                    input.NullSafeLowerInvariant().StartsWith("atcc")
                ||
                    input.NullSafeLowerInvariant().StartsWith("nctc")
                )
                )
                || specimenTypeNumber == 99
                )
            {
                return input;
            }
            // The hasher is cached and rebuilt only when the salt changes. Null and empty salts
            // compare equal here, so switching between them keeps the same hasher.
            if (s_userProvidedSaltHasher == null || (s_userProvidedSaltHasher.UserProvidedSaltString ?? "") != (salt ?? ""))
            {
                s_userProvidedSaltHasher = new Hashing(salt);
            }

            return s_userProvidedSaltHasher.HashString(input, outputLength, '0', includeUnderscores, hexadecimalOutput);
        }

        /// <summary>
        /// Specimen Legacy Types codes were based on numbers, e.g. 90 = Fecal. The Current
        /// design is that specimen types are string codes, e.g. 'fe' = Fecal
        /// </summary>
        public static string ConvertOldSpecimenType(ref string SpecType)
        {
            // The two-letter code is kept unless the last two characters match a mapped legacy
            // number. Any result that is not exactly two characters becomes two spaces.
            string TempStr = Strings.Left(SpecType, 2);
            string TempStr2 = Strings.Right(SpecType, 2);

            switch (TempStr2 ?? "")
            {
                case "":
                    {
                        break;
                    }

                case "20":
                    {
                        // Legacy number 20 maps to whatever code sits at list position 18, not
                        // position 20.
                        TempStr = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode;
                        break;
                    }

                case "90":
                    {
                        // Legacy number 90 is converted only when the code starts with "ot" or
                        // "au". Other codes ending in 90 keep their first two letters.
                        if (TempStr == "ot" || TempStr == "au")
                        {
                            // Feces is now 'fe'
                            TempStr = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[89]].SpecimenCode;
                        }
                        break;
                    }

                default:
                    {
                        // The numeric value of the last two characters indexes the position list
                        // directly. The code changes only when that specimen has a non-empty code;
                        // otherwise the leading two characters are kept.
                        if (!string.IsNullOrEmpty(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[(int)Math.Round(Conversion.Val(TempStr2))]].SpecimenCode))
                        {
                            TempStr = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[(int)Math.Round(Conversion.Val(TempStr2))]].SpecimenCode;
                        }

                        break;
                    }
            }

            if (Strings.Len(TempStr) == 2)
            {
                return TempStr;
            }
            else
            {
                return "  ";
            }
        }

        // Calculate the Age
        public static string CalculateAge(DateTime startDate, DateTime endDate, bool displayInvalidAgeMessage)
        {
            // A birth date after the specimen date cannot give an age. The caller gets an empty
            // string, and a message appears only in interactive mode.
            if (startDate > endDate)
            {
                if (displayInvalidAgeMessage && !Globals.s_batchMode)
                {
                    _ = MessageBox.Show(
                            TorroTec.TorroTec_Resources.Resources.TheAgeCouldNotBeCalculated + "\r\n" +
                            TorroTec.TorroTec_Resources.Resources.TheSpecimenDatePrecedesTheDateOfBirth);
                }

                return string.Empty;
            }

            // The time of day is dropped so that a specimen taken on the birthday counts that day
            // in full.
            startDate = startDate.Date;
            endDate = endDate.Date;

            // Both dates become yyyyMMdd integers, so the difference counts whole years in its
            // ten-thousands place. For example, 20240315 - 20100320 = 139995, which gives 13 years
            // because the March 15 anniversary has not reached March 20.
            int desiredEndDate = int.Parse(endDate.ToString("yyyyMMdd"));
            int incomingStartDate = int.Parse(startDate.ToString("yyyyMMdd"));
            int intervalBetweenDates = desiredEndDate - incomingStartDate;
            // An interval of 10000 or more means at least one full year has passed, and the age is
            // given in years with no suffix.
            if (intervalBetweenDates >= 10000)
            {
                return (intervalBetweenDates / 10000).ToString();
            }
            else if (intervalBetweenDates >= 100)
            {
                int monthDifference = 0;
                if (endDate.Year == startDate.Year)
                {
                    monthDifference = endDate.Month - startDate.Month;
                }
                else if (endDate.Month < startDate.Month)
                {
                    // When the end month comes earlier in the next year, the months wrap past
                    // December. For example, December 15 to March 20 gives 12 + 3 - 12 = 3 months.
                    monthDifference = 12 + endDate.Month - startDate.Month;
                }
                else
                {
                    // This branch is reached when the years differ but the end month is not before
                    // the start month.
                    monthDifference = 12 - (endDate.Month - startDate.Month);
                }

                // A month counts only once the day of the month has been reached. March 20 to
                // May 10 yields 1m, not 2m. Less than a full month gives the day count instead.
                if (endDate.Day < startDate.Day)
                {
                    monthDifference -= 1;
                }

                if (monthDifference <= 0)
                {
                    return $"{endDate.Subtract(startDate).Days}d";
                }

                return $"{monthDifference}m";
            }
            else
            {
                // An interval under 100 means less than a month, so the age is the exact day count
                // with a "d" suffix.
                int days = endDate.Subtract(startDate).Days;
                return $"{days}d";
            }
        }


        //****************************************************************
        // MergeFieldDefinitions
        //****************************************************************
        // Involved Modules/Procedures:
        // modDatabaseTools.MergeFieldDefinitions**
        // frmCombineDatabases.cmdCombine_Click
        // frmPatientDataAppend.cmdCombine_Click
        //
        /// <summary>
        /// Create an output Field Array based on the union of the input Field Arrays.
        /// </summary>
        /// <param name="FieldArray1">First input array.</param>
        /// <param name="FieldArray2">Second input array.</param>
        /// <param name="MergedFieldArray">Merged output array.</param>
        /// <returns>True on succcess.</returns>
        public static bool MergeFieldDefinitions(ref DataField[] FieldArray1, ref DataField[] FieldArray2,
            ref DataField[] MergedFieldArray)
        {
            bool foundField;
            int maxRowIndex;
            int i, j, k;
            // The merged array is sized for every field of both inputs. Element 0 is left unused,
            // matching the 1-based loops, and the array is trimmed once the merge is done.
            MergedFieldArray = new DataField[Information.UBound(FieldArray1, 1) + Information.UBound(FieldArray2, 1) + 1];

            // Loop through array 1... trying to find a match in array 2 -
            // 4 possibilities:
            // 1 - Fields are the same Name, same length, same type - nothing to do
            // 2 - Fields are the same Name, different sizes, same type - use the larger length
            // 3 - Fields are the same Name, same sizes, different type - revert to the more-inclusive text type
            // 4 - Not in the second array - to build the merged array no action is required because this field is in the combined set already

            for (i = 1; i <= Information.UBound(FieldArray1, 1); i++)
            {
                foundField = false;
                for (j = 1; j <= Information.UBound(FieldArray2, 1); j++)
                {
                    // Names must match exactly, including case. Null and empty names count as
                    // equal.
                    if ((FieldArray1[i].dbName ?? "") == (FieldArray2[j].dbName ?? ""))
                    {
                        MergedFieldArray[i].dbName = FieldArray1[i].dbName;

                        int lengthVal = FieldArray1[i].dbLength;

                        if (lengthVal >= FieldArray2[j].dbLength)
                        {
                            MergedFieldArray[i].dbLength = FieldArray1[i].dbLength;
                        }
                        else if (lengthVal < FieldArray2[j].dbLength)
                        {
                            MergedFieldArray[i].dbLength = FieldArray2[j].dbLength;
                        }

                        // Whenever exactly one side is a date, the merged field becomes text of at
                        // least 10 characters, so the date values still fit as text.
                        if ((FieldArray1[i].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                        {
                            if ((FieldArray2[j].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                            {
                                MergedFieldArray[i].dbType = FieldArray1[i].dbType;
                            }
                            else
                            {
                                MergedFieldArray[i].dbType = FieldTypes.Text;
                                if (MergedFieldArray[i].dbLength < 10)
                                {
                                    MergedFieldArray[i].dbLength = 10;
                                }
                            }
                        }
                        else if ((FieldArray2[j].dbType ?? "") == (FieldArray1[i].dbType ?? ""))
                        {
                            MergedFieldArray[i].dbType = FieldArray1[i].dbType;
                        }
                        else
                        {
                            // Any two differing types that are not date-related also fall back to
                            // text, keeping the larger of the two lengths.
                            MergedFieldArray[i].dbType = FieldTypes.Text;
                            if ((FieldArray2[j].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                            {
                                if (MergedFieldArray[i].dbLength < 10)
                                {
                                    MergedFieldArray[i].dbLength = 10;
                                }
                            }
                        }
                        foundField = true;
                        break;
                    }
                }

                // A field found only in the first array is copied unchanged at its original
                // position.
                if (foundField == false)
                {
                    MergedFieldArray[i].dbName = FieldArray1[i].dbName;
                    MergedFieldArray[i].dbLength = FieldArray1[i].dbLength;
                    MergedFieldArray[i].dbType = FieldArray1[i].dbType;
                }
            }

            // Step 5 - now deal with fields in Array 2 but not in Array 1 - add them on to the end

            maxRowIndex = Information.UBound(FieldArray1, 1);

            // Fields found only in the second array are appended after the last position of the
            // first array, in the order of the second array.
            for (i = 1; i <= Information.UBound(FieldArray2, 1); i++)
            {
                foundField = false;
                for (k = 1; k <= Information.UBound(FieldArray1, 1); k++)
                {
                    if ((FieldArray2[i].dbName ?? "") == (FieldArray1[k].dbName ?? ""))
                    {
                        foundField = true;
                        break;
                    }
                }

                if (!foundField)
                {
                    maxRowIndex += 1;
                    MergedFieldArray[maxRowIndex].dbName = FieldArray2[i].dbName;

                    MergedFieldArray[maxRowIndex].dbLength = FieldArray2[i].dbLength;

                    MergedFieldArray[maxRowIndex].dbType = FieldArray2[i].dbType;
                }
            }

            // The size is maxRowIndex + 1 so that the last 1-based element is kept along with the
            // unused element 0.
            Array.Resize(ref MergedFieldArray, maxRowIndex + 1);

            return true;
        }

        //****************************************************************
        // CheckValidDataFile
        //****************************************************************
        // CALNEVIOViews.cmdDataViewer.Click
        // CALNEVIOViews.cmdListView.Click
        // modDatabaseTools.CheckValidDataFile
        // modGeneral.SelectFileOrFolder
        //
        // This function checks if a data file is valid
        public static bool CheckValidDataFile(string TheDataFilePath, string TheDataFileName, ref string TheDataFileFormat)
        {
            // Identify the data file format
            if (TheDataFileName.IsAccess())
            {
                // Access and SQLite files are identified from the name alone and are not opened.
                TheDataFileFormat = DataFileFormats.Access;
                return true;
            }
            else if (TheDataFileName.IsSQLite())
            {
                TheDataFileFormat = DataFileFormats.SQLite;
                return true;
            }
            else
            {
                TheDataFileFormat = DataFileFormats.dBASE;

                // Check that it is a valid dBASE file
                DataField[] inputDataFileFields = null;
                // Any name that is not Access or SQLite is treated as dBASE, and its header is
                // actually opened to confirm it.
                return dBASE_Library.IsValid_dBASE(TheDataFilePath + TheDataFileName, ref inputDataFileFields, true) == dBASE_Library.dBASE_FileStatus.IsValidFile;
            }
        }

        //****************************************************************
        // ExtractFileNamePath
        //****************************************************************
        // CALNEVIOViews.mnuDataRetrieve_Click
        // CALNEVIOViews.cmdDataViewer_Click
        // CALNEVIOViews.cmdListView_Click
        // frmIDEntryOptions.cmdOK_Click
        // modDatabaseTools.ExtractFileNamePath*
        // modGeneral.GetBulkConversionPath
        // modGeneral.GetBulkPrintListing
        // PlainText_Library.LoadIntoStructArrays
        //
        public static void ExtractFileNamePath(string FileNameAndPath, ref string FilePath, ref string FileName, string DefaultPath)
        {
            if (IsValidFileName(FileNameAndPath))
            {
                // A relative or blank name is resolved against DefaultPath only if that folder
                // exists. Otherwise both outputs are cleared.
                if (string.IsNullOrWhiteSpace(FileNameAndPath) || !Path.IsPathRooted(FileNameAndPath))
                {
                    if (Directory.Exists(DefaultPath))
                    {
                        FilePath = DefaultPath;
                        FileName = FileNameAndPath;
                    }
                    else
                    {
                        FilePath = string.Empty;
                        FileName = string.Empty;
                    }
                }
                else
                {
                    var fullPath = Path.GetFullPath(FileNameAndPath);
                    // The path is returned with a trailing separator so that callers can join it
                    // with the file name by simple concatenation.
                    FilePath = Path.GetFullPath($"{Path.GetDirectoryName(fullPath)}\\");
                    FileName = Path.GetFileName(fullPath);
                }
            }
            else
            {
                // If the name fails validation, the text is still split at the last separator so
                // that callers get a path and name to report.
                if (FileNameAndPath.Contains(Path.DirectorySeparatorChar.ToString()))
                {
                    if (FileNameAndPath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                    {
                        FilePath = FileNameAndPath;
                        FileName = string.Empty;
                    }
                    else
                    {
                        FilePath = FileNameAndPath.Substring(0, FileNameAndPath.LastIndexOf(Path.DirectorySeparatorChar) + 1);
                        FileName = FileNameAndPath.Substring(FileNameAndPath.LastIndexOf(Path.DirectorySeparatorChar) + 1);
                    }
                }
                else if (Directory.Exists(DefaultPath))
                {
                    FilePath = DefaultPath;
                    FileName = FileNameAndPath;
                }
                else
                {
                    FilePath = string.Empty;
                    FileName = string.Empty;
                }
            }
        }

        #endregion Static Methods

    }
}
