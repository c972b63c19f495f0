/*
 * Static database-layer helpers: they turn raw text into ten-character uppercase field names,
 * validate and split file paths, hash identifiers with a salt, map four-character specimen codes,
 * format ages, merge two field lists and pick a data file format. The one-argument IsValidFileName
 * splits a path and passes the parts to the two-argument overload, which both FileExists and
 * ExtractFileNamePath rely on. HashString keeps one hasher in the shared field
 * s_userProvidedSaltHasher and rebuilds it only when the salt changes. Several methods read
 * Globals for the batch-mode flag and the specimen tables, and they show message boxes only when
 * not in batch mode.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    static partial class modDatabaseTools
    {
        // Note that Microsoft Word goes from O (letter O) to Oz, and that's one character longer than this
        // BUT, Microsoft Word also won't allow underscores as the first character of a bookmark, whereas
        // _Spec has always worked in CALNEVIO 5, so we'll keep it for now because changing it could "break" a
        // lot of .docx templates that have already been created.
        public static string ValidateDBaseFieldName(string TheOriginalName)
        {
            // Trimming comes before the replacements so that leading and trailing spaces are
            // dropped rather than turned into underscores; punctuation and spaces then become
            // underscores, and ø, Ø, æ and Æ become plain ASCII letters.
            TheOriginalName = TheOriginalName.Trim();
            TheOriginalName = TheOriginalName.Replace("-", "_");
            TheOriginalName = TheOriginalName.Replace(".", "_");
            TheOriginalName = TheOriginalName.Replace(",", "_");
            TheOriginalName = TheOriginalName.Replace("?", "_");
            TheOriginalName = TheOriginalName.Replace(" ", "_");
            TheOriginalName = TheOriginalName.Replace(">", "_");
            TheOriginalName = TheOriginalName.Replace("<", "_");
            TheOriginalName = TheOriginalName.Replace("=", "_");
            TheOriginalName = TheOriginalName.Replace("ø", "o");
            TheOriginalName = TheOriginalName.Replace("Ø", "O");
            TheOriginalName = TheOriginalName.Replace("æ", "a");
            TheOriginalName = TheOriginalName.Replace("Æ", "A");

            // 1) IF the first character is a digit, then change this to an underscore
            // because no databases like a leading digit for a field name
            if (TheOriginalName.Length > 0 && TheOriginalName[0] >= '0' && TheOriginalName[0] <= '9')
            {
                // MidStmtStr uses 1-based positions here, so only the first character is
                // overwritten and the length stays the same, e.g. "2024X" becomes "_024X".
                StringType.MidStmtStr(ref TheOriginalName, 1, 1, "_");
            }

            // The length is checked after all the substitutions, so the ten-character limit
            // applies to the final form, e.g. "Patient_Name" is shortened to "Patient_Na" after a
            // warning.
            if (TheOriginalName.Length > 10)
            {
                modMiscellaneous.WarningMsg("The field name is too long and will be shortened.\r\n" + TheOriginalName + " --> " + Strings.Left(TheOriginalName, 10), "");
                TheOriginalName = Strings.Left(TheOriginalName, 10);
            }

            // 2) We can finish up by requiring that all names be made uppercase during this validation
            var ValidateDBaseFieldName = SmartUpperCase(TheOriginalName);
            return ValidateDBaseFieldName;
        }

        /// <summary>
        /// Splits at the last separator and keeps that separator on the directory part, e.g.
        /// @"C:\data\lab.dbf" becomes @"C:\data\" and "lab.dbf", so the overload can test the two
        /// parts against different character sets. A string with no separator is treated wholly as
        /// a file name, and a null argument throws on Contains.
        /// </summary>
        public static bool IsValidFileName(string fullPath)
        {
            if (fullPath.Contains(Conversions.ToString(Path.DirectorySeparatorChar)))
            {
                // A path ending in a separator names a folder with no file, so it is rejected
                // before splitting.
                if (fullPath.EndsWith(Conversions.ToString(Path.DirectorySeparatorChar)))
                    return false;

                string DirPath = fullPath.Substring(0, fullPath.LastIndexOf(Path.DirectorySeparatorChar) + 1);
                string Filename = fullPath.Substring(fullPath.LastIndexOf(Path.DirectorySeparatorChar) + 1);

                return IsValidFileName(DirPath, Filename);
            }
            else
            {
                return IsValidFileName(string.Empty, fullPath);
            }
        }

        public static bool IsValidFileName(string filePath, string fileName)
        {
            // The parts are concatenated so that either one may be empty, but not both.
            if (string.IsNullOrWhiteSpace(filePath + fileName))
            {
                return false;
            }

            if (System.IO.Path.GetInvalidPathChars().Any((c) => filePath.Contains(Conversions.ToString(c))))
            {
                return false;
            }

            // The directory separator is taken out of the invalid set, so a file name carrying a
            // relative subfolder such as @"sub\a.dbf" still passes.
            if (System.IO.Path.GetInvalidFileNameChars().Except(new[] { Path.DirectorySeparatorChar }).Any((c) => fileName.Contains(Conversions.ToString(c))))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// InvalidFilename is cleared first so that callers can tell a malformed name from a
        /// missing file, since both cases return false.
        /// </summary>
        public static bool FileExists(string FilePath, string FileName, bool GiveMessage, ref bool InvalidFilename)
        {
            InvalidFilename = false;

            // If this is not a valid file path, then return false
            if (!IsValidFileName(FilePath, FileName))
            {
                InvalidFilename = true;
                if (GiveMessage && !Globals.s_batchMode)
                {
                    MessageBox.Show(Resources.FileName + ":  " + FilePath + FileName + "\r\n\r\n" + Resources.ThisIsNotAValidFileName);
                }
                return false;
            }
            // The parts are joined with no separator, so FilePath must already end with one.
            return File.Exists(FilePath + FileName);
        }

        /// <summary>
        /// Null or empty input, values beginning with "atcc" or "nctc" in any letter case, and any
        /// value with specimen type 99 are returned unhashed. The &amp;&amp; binds tighter than ||,
        /// so type 99 skips hashing whatever the input is.
        /// </summary>
        public static string HashString(string input, int outputLength, int specimenTypeNumber, string salt, bool includeUnderscores = true, bool hexadecimalOutput = false)
        {
            // Leave the ATCC codes as-is 
            if (string.IsNullOrEmpty(input)
                || (input.Length >= 4
                    && (input.NullSafeLowerInvariant().StartsWith("atcc") || input.NullSafeLowerInvariant().StartsWith("nctc"))
                    || specimenTypeNumber == 99))
            {
                return input;
            }

            // Null and empty salts count as equal. One hasher is reused across calls until a
            // different salt arrives, so alternating salts will rebuild it on every call.
            if (s_userProvidedSaltHasher is null || (s_userProvidedSaltHasher.UserProvidedSaltString ?? "") != (salt ?? ""))
            {
                s_userProvidedSaltHasher = new Hashing(salt);
            }

            return s_userProvidedSaltHasher.HashString(input, outputLength, '0', includeUnderscores, hexadecimalOutput);
        }

        /// <summary>
        /// Treats the first two characters as the base code and the last two as a culture-type
        /// number, e.g. "bl05" gives base "bl" and looks up list position 5. SpecType is never
        /// changed, despite being passed by ref.
        /// </summary>
        public static string ConvertOldSpecimenType(ref string SpecType)
        {
            string NewCode = Strings.Left(SpecType, 2);
            string CultureType = Strings.Right(SpecType, 2);
            switch ((CultureType ?? ""))
            {
                // Happens only for empty input, which leaves NewCode empty, so the method returns
                // two spaces.
                case "":
                    {
                        break;
                    }

                // Culture type "20" always maps to list position 18, never to position 20.
                case "20":
                    {
                        NewCode = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode;
                        break;
                    }

                case "90":
                    {
                        // For "90", only the base codes "ot" and "au" are remapped, to position
                        // 89; any other base is kept.
                        if (NewCode == "ot" || NewCode == "au")
                            NewCode = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[89]].SpecimenCode;
                        break;
                    }

                default:
                    {
                        // Val reads leading digits and gives 0 for text, so a two-character input
                        // such as "bl", where Left and Right return the same characters, looks up
                        // position 0. The base code is kept when the table entry is empty.
                        if (!string.IsNullOrEmpty(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[(int)Math.Round(Conversion.Val(CultureType))]].SpecimenCode))
                        {
                            NewCode = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[(int)Math.Round(Conversion.Val(CultureType))]].SpecimenCode;
                        }
                        break;
                    }
            }

            // Any result that is not exactly two characters becomes two spaces.
            string ConvertOldSpecimenType = (Strings.Len(NewCode) == 2) ? NewCode : "  ";
            return ConvertOldSpecimenType;
        }


        /// <summary>
        /// Returns the age as whole years, as months with an "m" suffix, or as days with a "d"
        /// suffix. A start date after the end date gives an empty string and, unless in batch mode,
        /// an optional message.
        /// </summary>
        public static string CalculateAge(DateTime startDate, DateTime endDate, bool displayInvalidAgeMessage)
        {
            if (startDate > endDate)
            {
                if (displayInvalidAgeMessage && !Globals.s_batchMode)
                {
                    MessageBox.Show(Resources.TheAgeCouldNotBeCalculated + "\r\n" + Resources.TheSpecimenDatePrecedesTheDateOfBirth);
                }
                return string.Empty;
            }

            startDate = startDate.Date;
            endDate = endDate.Date;
            // Subtracting the yyyyMMdd integers counts whole years in the ten-thousands place,
            // e.g. 20240315 − 19900720 = 339595, so the result is "33".
            int num1 = int.Parse(endDate.ToString("yyyyMMdd"));
            int num2 = int.Parse(startDate.ToString("yyyyMMdd"));
            int i = num1 - num2;
            if (i >= 10000)
                return (i / 10000).ToString();
            // Under a year, a difference of at least 100 means the month has changed, e.g.
            // 2023-11-20 to 2024-02-10 gives 9090, so j = 12 + 2 − 11 = 3, which becomes 2 because
            // day 10 is before day 20, giving "2m".
            if (i >= 100)
            {
                int j;
                if (endDate.Year == startDate.Year)
                    j = endDate.Month - startDate.Month;
                else if (endDate.Month < startDate.Month)
                    j = 12 + endDate.Month - startDate.Month;
                else
                    j = 12 - (endDate.Month - startDate.Month);
                if (endDate.Day < startDate.Day)
                    --j;
                // When fewer than a full month has passed, j is 0 and the code falls through to
                // days, e.g. 2023-12-20 to 2024-01-10 gives j = 0 and then "21d".
                if (j > 0)
                    return string.Format("{0}m", (object)j);
            }
            int k = endDate.Subtract(startDate).Days;
            return string.Format("{0}d", (object)k);
        }


        /// <summary>
        /// Both arrays are read as 1-based, so index 0 is skipped. The output is first sized to
        /// hold every field of both arrays and trimmed at the end, and the method always returns
        /// true. Example: A = {NAME Text 20, DOB Date 8} and B = {DOB Text 12, AGE Num 3} give NAME
        /// Text 20, DOB Text 12 and AGE Num 3, with a final size of 4.
        /// </summary>
        public static bool MergeFieldDefinitions(ref DataField[] FieldArray1, ref DataField[] FieldArray2, ref DataField[] MergedFieldArray)
        {
            // STEP 1:
            // Build the fields using the fields in Table 1
            MergedFieldArray = new DataField[Information.UBound(FieldArray1, 1) + Information.UBound(FieldArray2, 1) + 1];
            bool ThisFieldExists;
            int j;
            // Each field of the first array keeps its own index in the output, so the first-array
            // fields come first in their original order.
            for (int i = 1, loopTo = Information.UBound(FieldArray1, 1); i <= loopTo; i++)
            {
                ThisFieldExists = false;
                for (j = 1; j <= Information.UBound(FieldArray2, 1); j++)
                {
                    // A name match takes the longer of the two lengths and breaks at the first
                    // match, so later duplicates in the second array are ignored.
                    if ((FieldArray1[i].dbName ?? "") == (FieldArray2[j].dbName ?? ""))
                    {
                        MergedFieldArray[i].dbName = FieldArray1[i].dbName;
                        if (FieldArray1[i].dbLength >= FieldArray2[j].dbLength)
                        {
                            MergedFieldArray[i].dbLength = FieldArray1[i].dbLength;
                        }
                        else if (FieldArray1[i].dbLength < FieldArray2[j].dbLength)
                        {
                            MergedFieldArray[i].dbLength = FieldArray2[j].dbLength;
                        }
                        string tempMatchVar = FieldArray1[i].dbType ?? "";
                        // Types that differ are widened to Text, and when either side is a Date
                        // the length is raised to at least 10.
                        if (tempMatchVar == (FieldTypes.Date_ ?? ""))
                        {
                            if ((FieldArray2[j].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                            {
                                MergedFieldArray[i].dbType = FieldArray1[i].dbType;
                            }
                            else
                            {
                                MergedFieldArray[i].dbType = FieldTypes.Text; // Text or Character
                                if (MergedFieldArray[i].dbLength < 10)          // Not at all sure this is right or useful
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
                            MergedFieldArray[i].dbType = FieldTypes.Text; // Text or Character
                            if ((FieldArray2[j].dbType ?? "") == (FieldTypes.Date_ ?? "") && MergedFieldArray[i].dbLength < 10)            // Not at all sure this is right or useful
                            {
                                MergedFieldArray[i].dbLength = 10;
                            }
                        }

                        ThisFieldExists = true;
                        break;
                    }
                }

                if (!ThisFieldExists)
                {
                    MergedFieldArray[i].dbName = FieldArray1[i].dbName;
                    MergedFieldArray[i].dbLength = FieldArray1[i].dbLength;
                    MergedFieldArray[i].dbType = FieldArray1[i].dbType;
                }
            }

            // Second-array fields missing from the first array are appended after the last
            // first-array index. Duplicate names within the second array are each appended.
            int FieldCounter = Information.UBound(FieldArray1, 1);
            for (int i = 1, loopTo1 = Information.UBound(FieldArray2, 1); i <= loopTo1; i++)
            {
                ThisFieldExists = false;
                for (j = 1; j <= Information.UBound(FieldArray1, 1); j++)
                {
                    if ((FieldArray2[i].dbName ?? "") == (FieldArray1[j].dbName ?? ""))
                    {
                        ThisFieldExists = true;
                        break;
                    }
                }

                if (ThisFieldExists == false)
                {
                    // If this field does not already exist in the first one, ADD it
                    FieldCounter += 1;
                    MergedFieldArray[FieldCounter].dbName = FieldArray2[i].dbName;
                    MergedFieldArray[FieldCounter].dbLength = FieldArray2[i].dbLength;
                    MergedFieldArray[FieldCounter].dbType = FieldArray2[i].dbType;
                }
            }

            // Trims the unused slots; the upper bound equals the number of merged fields.
            Array.Resize(ref MergedFieldArray, FieldCounter + 1);

            var MergeFieldDefinitions = true;
            return MergeFieldDefinitions;
        }


        /// <summary>
        /// Access and SQLite are decided from the file name alone, without opening the file, and
        /// always return true. Every other file is treated as dBASE and is valid only when its
        /// status is Current.
        /// </summary>
        public static bool CheckValidDataFile(string TheDataFilePath, string TheDataFileName, ref string TheDataFileFormat)
        {
            // FAST ASSIGNMENT FOR SQLITE/ACCESS?
            
            if (TheDataFileName.IsAccess())
            {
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
                // The format is set to dBASE before the check, so the ref still holds dBASE when
                // the method returns false.
                TheDataFileFormat = DataFileFormats.dBASE;
                DataField[] FieldArray = null;
                // The field list read during the check is discarded; the path is joined directly,
                // so it needs a trailing separator.
                return dBASE_Library.IsValid_dBASE(TheDataFilePath + TheDataFileName, ref FieldArray, true) == dBASE_Library.dBASE_FileStatus.Valid;
            }
        }


        public static void ExtractFileNamePath(string FileNameAndPath, ref string FilePath, ref string FileName, string DefaultPath)
        {
            // A valid relative name is paired with DefaultPath, keeping any subfolder in the file
            // name. If that folder is missing, both outputs become empty.
            if (modDatabaseTools.IsValidFileName(FileNameAndPath))
            {
                // If it's a fully-qualified, rooted path and filename we will use that path:
                if (string.IsNullOrWhiteSpace(FileNameAndPath) || !Path.IsPathRooted(FileNameAndPath))
                {
                    // If it's not rooted, only use the filename and then supply the current default path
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
                    string withEndBackslash;
                    string fileAndPath;
                    // GetFullPath resolves "." and ".." segments, e.g. @"C:\data\..\lab\x.dbf"
                    // gives @"C:\lab\" and "x.dbf"; adding "\" before normalizing makes the folder
                    // part end with a separator.
                    fileAndPath = Path.GetFullPath(FileNameAndPath);
                    // ensure it ends with a backslash
                    withEndBackslash = Path.GetFullPath(string.Format(@"{0}\", Path.GetDirectoryName(fileAndPath)));
                    FilePath = withEndBackslash;
                    FileName = Path.GetFileName(fileAndPath);
                }

            }

            else
            {
                // This will happen in circumstances when we might get a path only, or a filename only
                if (FileNameAndPath.Contains(Conversions.ToString(Path.DirectorySeparatorChar)))
                {
                    // It's a folder path, with no filename
                    if (FileNameAndPath.EndsWith(Conversions.ToString(Path.DirectorySeparatorChar)))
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
                    // It's only a filename.  Use the default path.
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
    }
}
