/*
 * Turns raw date text from an import file into DateTime values and resolves configured field names
 * to column positions and to slots in the global field tables. DateFormatFix chooses one of three
 * parses: a Japanese era parse, a fixed-position parse or a delimited parse, based on the country
 * code and the date format. It then validates the parts and reports rejected dates through
 * ConversionMessage before returning DateTime.MinValue. FindStandardExportFields and
 * DefineExportFileFields both walk Globals.BacLinkFields from index 1. The MatchDataFieldNames
 * methods write matched numbers, positions and lengths straight into Globals.BacLinkFields and
 * Globals.ImportFileDrugs through ref locals, passing each single name to the header or no-header
 * matcher.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data.Common;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        /// <summary>
        /// Returns DateTime.MinValue in these cases: empty, "00/00/00" or "UNSPECIFIED" input; an
        /// invalid format; or any date that fails validation. Otherwise it returns DateSerial of
        /// the parsed year, month and day. When ConvertEnglishMonthNames managed to parse the whole
        /// string, it returns that date instead.
        /// </summary>
        private static DateTime DateFormatFix(string localdate, TorroTec.Type_ImportDate configFileFormat)
        {
            //convert any invalid source date into a date that CALNEVIO will accept
            string temp = localdate;
            bool hasError = false;
            // Day, month and year start at 0, and 0 later means "not read"; the all-zero rejection
            // and the default-to-1 steps below depend on that.
            int day = 0;
            int month = 0;
            int year = 0;

            string[] temparray;
            int start;
            int second;
            int third;
            string max;
            string tempmonth;
            string strerror;
            // Stays DateTime.MinValue unless the fallback in ConvertEnglishMonthNames parses the
            // whole value, in which case it replaces the DateSerial result at the end.
            DateTime tempDateWindows = default;
            // tempArray and fieldCount receive the split fields from Misc.ParseDelimitedLine in
            // the era branches.
            string[] tempArray = Array.Empty<string>();
            int fieldCount = 0;
            // Set only when an era letter is recognised; it makes both format-driven parsing paths
            // below be skipped.
            bool isEraDate = false;

            // Strings.UCase makes the "UNSPECIFIED" test case-insensitive; these placeholder
            // values return MinValue without any error message.
            if (string.IsNullOrEmpty(localdate) || localdate == "00/00/00" || Strings.UCase(localdate) == "UNSPECIFIED")
            {
                return DateTime.MinValue;
            }
            // An invalid format also returns MinValue silently, unlike a date that fails
            // validation, which raises ConversionMessage.
            if (!configFileFormat.ValidFormat)
            {
                return DateTime.MinValue;
            }
            temp = localdate; // save input in case we need to save later.
            // Only the first character is tested, so a value starting with any other letter or
            // with a digit falls through to the format-driven parsing below even when the country
            // code is "JPN".
            if (Globals.BaclinkConfig.CountryCode == "JPN")
            {
                //In Japan, the year is counted within the imperial era.
                switch (Strings.Left(temp, 1)) // " M01.01.01 10:06:00"
                {
                    // Each era case reads year, month and day either from a "." split, a "/"
                    // split, or fixed two-character slots at positions 2, 4 and 6, then adds that
                    // era's year offset.
                    case "M":
                        if (Strings.InStr(localdate, ".") > 0)
                        {
                            // Fields are read from indices 1 to 3 of tempArray, and Mid(…, 2)
                            // drops the era letter from the first one, so "M45.03.12" gives era
                            // year 45, month 3, day 12.
                            Misc.ParseDelimitedLine(localdate, ".", false, ref fieldCount, ref tempArray, 0, true);
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(tempArray[1], 2)));
                            month = Convert.ToInt32(Conversion.Val(tempArray[2]));
                            day = Convert.ToInt32(Conversion.Val(tempArray[3]));
                        }
                        else if (Strings.InStr(localdate, "/") > 0)
                        {
                            // Same layout with "/" as separator, e.g. "M45/03/12".
                            Misc.ParseDelimitedLine(localdate, "/", false, ref fieldCount, ref tempArray, 0, true);
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(tempArray[1], 2)));
                            month = Convert.ToInt32(Conversion.Val(tempArray[2]));
                            day = Convert.ToInt32(Conversion.Val(tempArray[3]));
                        }
                        else
                        {
                            // Undelimited form: "M450312" gives era year 45, month 3 and day 12
                            // from the two-character slots.
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 2, 2)));
                            month = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 4, 2)));
                            day = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 6, 2)));
                        }
                        // Era year 45 becomes 45 + 1867 = 1912.
                        year = year + 1867;
                        isEraDate = true;
                        break;
                    case "T":
                        if (Strings.InStr(localdate, ".") > 0)
                        {
                            Misc.ParseDelimitedLine(localdate, ".", false, ref fieldCount, ref tempArray, 0, true);
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(tempArray[1], 2)));
                            month = Convert.ToInt32(Conversion.Val(tempArray[2]));
                            day = Convert.ToInt32(Conversion.Val(tempArray[3]));
                        }
                        else if (Strings.InStr(localdate, "/") > 0)
                        {
                            Misc.ParseDelimitedLine(localdate, "/", false, ref fieldCount, ref tempArray, 0, true);
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(tempArray[1], 2)));
                            month = Convert.ToInt32(Conversion.Val(tempArray[2]));
                            day = Convert.ToInt32(Conversion.Val(tempArray[3]));
                        }
                        else
                        {
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 2, 2)));
                            month = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 4, 2)));
                            day = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 6, 2)));
                        }
                        // Era year 5 becomes 5 + 1911 = 1916.
                        year = year + 1911;
                        isEraDate = true;
                        break;
                    case "S":
                        if (Strings.InStr(localdate, ".") > 0)
                        {
                            Misc.ParseDelimitedLine(localdate, ".", false, ref fieldCount, ref tempArray, 0, true);
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(tempArray[1], 2)));
                            month = Convert.ToInt32(Conversion.Val(tempArray[2]));
                            day = Convert.ToInt32(Conversion.Val(tempArray[3]));
                        }
                        else if (Strings.InStr(localdate, "/") > 0)
                        {
                            Misc.ParseDelimitedLine(localdate, "/", false, ref fieldCount, ref tempArray, 0, true);
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(tempArray[1], 2)));
                            month = Convert.ToInt32(Conversion.Val(tempArray[2]));
                            day = Convert.ToInt32(Conversion.Val(tempArray[3]));
                        }
                        else
                        {
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 2, 2)));
                            month = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 4, 2)));
                            day = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 6, 2)));
                        }
                        // Era year 64 becomes 64 + 1925 = 1989.
                        year = year + 1925;
                        isEraDate = true;
                        break;
                    case "H":
                        if (Strings.InStr(localdate, ".") > 0)
                        {
                            Misc.ParseDelimitedLine(localdate, ".", false, ref fieldCount, ref tempArray, 0, true);
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(tempArray[1], 2)));
                            month = Convert.ToInt32(Conversion.Val(tempArray[2]));
                            day = Convert.ToInt32(Conversion.Val(tempArray[3]));
                        }
                        else if (Strings.InStr(localdate, "/") > 0)
                        {
                            Misc.ParseDelimitedLine(localdate, "/", false, ref fieldCount, ref tempArray, 0, true);
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(tempArray[1], 2)));
                            month = Convert.ToInt32(Conversion.Val(tempArray[2]));
                            day = Convert.ToInt32(Conversion.Val(tempArray[3]));

                        }
                        else
                        {
                            year = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 2, 2)));
                            month = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 4, 2)));
                            day = Convert.ToInt32(Conversion.Val(Strings.Mid(localdate, 6, 2)));
                        }
                        // Era year 1 becomes 1 + 1988 = 1989; all era results still go through the
                        // 1800-to-current-year check below.
                        year = year + 1988;
                        isEraDate = true;
                        break;
                }
            }
            hasError = false;
            // An empty DateDelimiter means fixed-position text: DayPosition, MonthPosition and
            // YearPosition are 1-based character offsets for Strings.Mid, and 0 means that part is
            // absent.
            if (!isEraDate && string.IsNullOrEmpty(configFileFormat.DateDelimiter))
            {
                if (configFileFormat.DayPosition > 0)
                {
                    // Reads two characters: "20210315" with DayPosition 7 gives "15".
                    NumericExtensions.TryToInvariantInt(Strings.Mid(localdate, configFileFormat.DayPosition, 2), ref day);
                }
                else
                {
                    // With no day position the date falls on the first of the month.
                    day = 1;
                }
                if (configFileFormat.MonthPosition > 0)
                {
                    NumericExtensions.TryToInvariantInt(Strings.Mid(localdate, configFileFormat.MonthPosition, 2), ref month);
                }
                else
                {
                    month = 1;
                }
                // Month is still 0 when its two characters give no nonzero number, e.g.
                // "15MAR2021" with MonthPosition 3 reads "MA"; the three letters "MAR" at that
                // position are then tried as an English month name.
                if (month == 0)
                {
                    ConvertEnglishMonthNames(Strings.Mid(localdate, configFileFormat.MonthPosition, 3), ref month, localdate, ref tempDateWindows);
                }
                if (configFileFormat.DayPosition == 0 & configFileFormat.MonthPosition == 0 & configFileFormat.YearPosition > 0)
                {
                    // With only a year position configured, the whole string is read as the year,
                    // so "2021" later becomes 1 January 2021.
                    year = NumericExtensions.ToInvariantInt(localdate);
                }
                else if (configFileFormat.YearPosition > 0)
                {
                    // HasCentury selects a four-digit year; otherwise two digits are read and
                    // widened by the century step below.
                    if (configFileFormat.HasCentury)
                    {
                        NumericExtensions.TryToInvariantInt(Strings.Mid(localdate, configFileFormat.YearPosition, 4), ref year);
                    }
                    else
                    {
                        NumericExtensions.TryToInvariantInt(Strings.Mid(localdate, configFileFormat.YearPosition, 2), ref year);
                    }
                }
            }
            else if (!isEraDate)
            {
                // Collapses double spaces so a padded value like "15  MAR 2021" still splits into
                // three parts on single spaces.
                if (configFileFormat.DateDelimiter == " ")
                {
                    localdate = localdate.Replace("  ", " ");
                }
                // Only indices 1 to 3 are filled, so the 1-based configured positions index it
                // directly.
                temparray = new string[4];
                if (configFileFormat.DayPosition > 0)
                {
                    // With a day part two delimiters are needed: "15/03/2021" splits into "15",
                    // "03" and "2021", and the third part keeps everything after the second
                    // delimiter, including any time.
                    start = Strings.InStr(localdate, configFileFormat.DateDelimiter);
                    second = Strings.InStr(start + 1, localdate, configFileFormat.DateDelimiter);
                    if (start > 0 && second > 0)
                    {
                        temparray[1] = Strings.Left(localdate, start - 1);
                        temparray[2] = Strings.Mid(localdate, start + 1, second - start - 1);
                        temparray[3] = Strings.Mid(localdate, second + 1);
                    }
                    else
                    {
                        hasError = true;
                    }
                }
                else
                {
                    // Without a day part one delimiter is expected, e.g. "03/2021" splits into
                    // "03" and "2021".
                    start = Strings.InStr(localdate, configFileFormat.DateDelimiter);
                    if (start > 0)
                    {
                        temparray[1] = Strings.Left(localdate, start - 1);
                        temparray[2] = Strings.Mid(localdate, start + 1);
                    }
                    else
                    {
                        hasError = true;
                    }
                }

                // Each part is cut at its first space and then at its first "T" to drop a trailing
                // time: "2021 10:06" gives "2021", and "15T10:06" from an ISO-style value gives
                // "15".
                if (!hasError)
                {
                    if (configFileFormat.DayPosition > 0)
                    {
                        max = temparray[configFileFormat.DayPosition];
                        third = Strings.InStr(max, " ");
                        if (third != 0)
                        {
                            max = Strings.Left(max, third - 1);
                        }
                        third = Strings.InStr(max, "T");
                        if (third != 0)
                        {
                            max = Strings.Left(max, third - 1);
                        }
                        // The trimmed day text is converted; text that is not a number leaves day
                        // at 0, which the checks below turn into 1.
                        NumericExtensions.TryToInvariantInt(max, ref day);
                    }
                    else
                    {
                        day = 1;
                    }
                    if (configFileFormat.MonthPosition > 0)
                    {
                        tempmonth = temparray[configFileFormat.MonthPosition];
                        third = Strings.InStr(tempmonth, " ");
                        if (third != 0)
                        {
                            tempmonth = Strings.Left(tempmonth, third - 1);
                        }
                        third = Strings.InStr(tempmonth, "T");
                        if (third != 0)
                        {
                            tempmonth = Strings.Left(tempmonth, third - 1);
                        }
                        NumericExtensions.TryToInvariantInt(tempmonth, ref month);
                    }
                    else
                    {
                        month = 1;
                    }
                    if (month == 0)
                    {
                        // Passes the untrimmed token, so a name like "OCT" is matched whole
                        // instead of as "OC" after the cut at its "T".
                        ConvertEnglishMonthNames(temparray[configFileFormat.MonthPosition], ref month, localdate, ref tempDateWindows);
                    }
                    max = temparray[configFileFormat.YearPosition];
                    third = Strings.InStr(max, " ");
                    if (third != 0)
                    {
                        max = Strings.Left(max, third - 1);
                    }
                    third = Strings.InStr(max, "T");
                    if (third != 0)
                    {
                        max = Strings.Left(max, third - 1);
                    }
                    // The year still needs widening if only two digits were present, e.g.
                    // "15/03/21".
                    NumericExtensions.TryToInvariantInt(max, ref year);
                }
            }

            // The range checks allow 0, the "not read" marker; day 31 is accepted for every month
            // and left to DateSerial.
            if (day < 0 || day > 31 || month < 0 || month > 12)
            {
                hasError = true;
            }
            // When nothing at all could be read, the value is rejected instead of being turned
            // into a default date.
            if (day == 0 && month == 0 && year == 0)
            {
                hasError = true;
            }
            // An unread day or month becomes 1, so a value carrying only month and year becomes
            // the first of that month.
            if (day == 0)
            {
                day = 1;
            }
            if (month == 0)
            {
                month = 1;
            }

            // Handle 2-digit years
            switch (year)
            {
                // Two-digit years are placed in s_currentCentury and moved back 100 years if that
                // lands in the future; with s_currentCentury at 2000, "30" gives 2030, which
                // becomes 1930 while 2030 is still ahead.
                case var case0 when 0 <= case0 && case0 <= 99:
                    {
                        year += s_currentCentury;
                        if (year > DateTime.Now.Year)
                        {
                            year = year - 100;
                        }

                        break;
                    }

                // Any other year below 1800 or after the current year is rejected; negative years
                // also land here.
                case var case1 when 1800 > case1 || case1 > DateTime.Now.Year:
                    {
                        hasError = true;
                        break;
                    }
            }

            if (hasError)
            {
                // The tab-separated message holds the raw value with its format, plus whatever
                // s_currentSpecimenNumber and s_currentPatientNumber hold at call time, so they
                // identify the record only if set before this call.
                strerror = string.Join("\t", new string[]
                {
                    Resources.InvalidDate + " (" + DatabaseHelper.NullSafeString(configFileFormat.DateFormat) + ") = " + DatabaseHelper.NullSafeString(localdate),
                    DynamicTranslator.DataField("Specimen number") + " = " + DatabaseHelper.NullSafeString(s_currentSpecimenNumber),
                    DynamicTranslator.DataField("Identification number") + " = " + DatabaseHelper.NullSafeString(s_currentPatientNumber)
                });
                // The event is raised only when a handler is attached; the date becomes MinValue
                // either way.
                ConversionMessage?.Invoke(strerror);

                return DateTime.MinValue;
            }

            // DateSerial rolls an out-of-range day into the next month, so day 31 with month 2 in
            // 2021 gives 3 March 2021.
            return tempDateWindows == DateTime.MinValue ? DateAndTime.DateSerial(year, month, day) : tempDateWindows;
        }
        /// <summary>
        /// Maps a three-letter English month abbreviation to 1–12 in mm. Any other text sets mm to
        /// 0 and tries the whole original value with Conversions.ToDate. On success that date goes
        /// to tempDateWindows and its month to mm. A parse exception is swallowed, leaving mm at 0
        /// and tempDateWindows unchanged.
        /// </summary>
        private static void ConvertEnglishMonthNames(string month, ref int mm, string localDateTemp, ref DateTime tempDateWindows)
        {
            // Strings.UCase makes "mar", "Mar" and "MAR" equal; full names such as "MARCH" are not
            // listed and go to the default branch.
            switch (Strings.UCase(month))
            {
                case "JAN":
                    {
                        mm = 1;
                        break;
                    }

                case "FEB":
                    {
                        mm = 2;
                        break;
                    }

                case "MAR":
                    {
                        mm = 3;
                        break;
                    }

                case "APR":
                    {
                        mm = 4;
                        break;
                    }

                case "MAY":
                    {
                        mm = 5;
                        break;
                    }

                case "JUN":
                    {
                        mm = 6;
                        break;
                    }

                case "JUL":
                    {
                        mm = 7;
                        break;
                    }

                case "AUG":
                    {
                        mm = 8;
                        break;
                    }

                case "SEP":
                    {
                        mm = 9;
                        break;
                    }

                case "OCT":
                    {
                        mm = 10;
                        break;
                    }

                case "NOV":
                    {
                        mm = 11;
                        break;
                    }

                case "DEC":
                    {
                        mm = 12;
                        break;
                    }

                default:
                    {
                        mm = 0;
                        try
                        {
                            // Conversions.ToDate parses by the current culture's date conventions,
                            // so this fallback depends on the machine's regional settings.
                            tempDateWindows = Conversions.ToDate(localDateTemp);
                            if (tempDateWindows != DateTime.MinValue)
                            {
                                // DateFormatFix returns this whole parsed date instead of its own
                                // DateSerial result, so the fallback's day and year take
                                // precedence.
                                mm = tempDateWindows.Month;
                            }
                        }
                        catch
                        {
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Records in Globals.FieldNumber the index in Globals.BacLinkFields of each known export
        /// column. Matching is exact on ExportField.dbName against CommonFields and VetFields names
        /// and a few literal names. Fields that are not present keep 0 from the reset.
        /// </summary>
        public static void FindStandardExportFields()
        {
            // The reset comes first so indices from an earlier table do not survive for fields
            // this one lacks.
            Globals.FieldNumber = (default);

            int loc_index;
            // Writes go through a ref to the global struct, so each assignment below updates
            // Globals.FieldNumber itself.
            ref Type_StandardFields field = ref Globals.FieldNumber;
            int loopTo = Information.UBound(Globals.BacLinkFields, 1);
            // Index 0 is skipped; the table is treated as 1-based up to its upper bound.
            for (loc_index = 1; loc_index <= loopTo; loc_index++)
            {
                // A null dbName is compared as ""; the first matching case wins, and if two fields
                // share a dbName the later index overwrites the earlier.
                switch (Globals.BacLinkFields[loc_index].ExportField.dbName ?? "")
                {
                    case var @case when @case == (CommonFields.Hidden.Country_A ?? ""):
                        {
                            field.Country = loc_index;
                            break;
                        }

                    case var case1 when case1 == (CommonFields.Hidden.Laboratory ?? ""):
                        {
                            field.Laboratory = loc_index;
                            break;
                        }

                    case var case2 when case2 == (CommonFields.Hidden.Origin ?? ""):
                        {
                            field.Origin = loc_index;
                            break;
                        }

                    case var case3 when case3 == (CommonFields.Origin.PatientID ?? ""):
                        {
                            field.PatientNumber = loc_index;
                            break;
                        }

                    case var case4 when case4 == (CommonFields.Origin.LastName ?? ""):
                        {
                            field.LastName = loc_index;
                            break;
                        }

                    case var case5 when case5 == (CommonFields.Origin.FirstName ?? ""):
                        {
                            field.FirstName = loc_index;
                            break;
                        }

                    case var case6 when case6 == (CommonFields.Origin.FullName ?? ""):
                        {
                            field.FullName = loc_index;
                            break;
                        }

                    case var case7 when case7 == (CommonFields.Origin.Sex ?? ""):
                        {
                            field.Sex = loc_index;
                            break;
                        }

                    case var case8 when case8 == (CommonFields.Origin.DateOfBirth ?? ""):
                        {
                            field.DateOfBirth = loc_index;
                            break;
                        }

                    // "ANIMAL" and "DATE_FINAL" below are compared as literal names rather than
                    // through CommonFields.
                    case "ANIMAL":
                        {
                            field.Animal = loc_index;
                            break;
                        }

                    case var case9 when case9 == (CommonFields.Origin.Age ?? ""):
                        {
                            field.Age = loc_index;
                            break;
                        }

                    case var case10 when case10 == (CommonFields.Location.Ward ?? ""):
                        {
                            field.Location = loc_index;
                            break;
                        }

                    case var case11 when case11 == (CommonFields.Location.Institution ?? ""):
                        {
                            field.Institution = loc_index;
                            break;
                        }

                    case var case12 when case12 == (CommonFields.Location.Department ?? ""):
                        {
                            field.Department = loc_index;
                            break;
                        }

                    case var case13 when case13 == (CommonFields.Location.WardType ?? ""):
                        {
                            field.LocationType = loc_index;
                            break;
                        }

                    case var case14 when case14 == (CommonFields.Origin.PatientType ?? ""):
                        {
                            field.AgeCategory = loc_index;
                            break;
                        }

                    case var case15 when case15 == (CommonFields.Specimen.SpecimenNumber ?? ""):
                        {
                            field.SpecimenNumber = loc_index;
                            break;
                        }

                    case var case16 when case16 == (CommonFields.Location.DateOfAdmission ?? ""):
                        {
                            field.DateAdmission = loc_index;
                            break;
                        }

                    case var case17 when case17 == (CommonFields.Specimen.SpecimenDate ?? ""):
                        {
                            field.SpecimenDate = loc_index;
                            break;
                        }

                    case "DATE_FINAL":
                        {
                            field.DateFinalized = loc_index;
                            break;
                        }

                    case var case18 when case18 == (CommonFields.Specimen.SpecimenType ?? ""):
                        {
                            field.SpecimenType = loc_index;
                            break;
                        }

                    case var case19 when case19 == (CommonFields.Specimen.LocalSpecimenCode ?? ""):
                        {
                            field.SpecimenTypeOriginal = loc_index;
                            break;
                        }

                    case var case20 when case20 == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
                        {
                            field.SpecimenTypeNumber = loc_index;
                            break;
                        }

                    case var case21 when case21 == (CommonFields.Specimen.Reason ?? ""):
                        {
                            field.SpecimenReason = loc_index;
                            break;
                        }

                    case var case22 when case22 == (CommonFields.Hidden.DateOfDataEntry ?? ""):
                        {
                            field.DateOfData = loc_index;
                            break;
                        }

                    case var case23 when case23 == (CommonFields.Microbiology.Organism ?? ""):
                        {
                            field.Organism = loc_index;
                            break;
                        }

                    case var case24 when case24 == (CommonFields.Hidden.IsolateNumber ?? ""):
                        {
                            field.IsolateNumber = loc_index;
                            break;
                        }

                    case var case25 when case25 == (CommonFields.Microbiology.LocalOrganismCode ?? ""):
                        {
                            field.OrganismOriginal = loc_index;
                            break;
                        }

                    case var case26 when case26 == (CommonFields.Hidden.OrganismType ?? ""):
                        {
                            field.OrganismType = loc_index;
                            break;
                        }

                    case var case27 when case27 == (CommonFields.Microbiology.Serotype ?? ""):
                        {
                            field.Serotype = loc_index;
                            break;
                        }

                    case var case28 when case28 == (CommonFields.Microbiology.BetaLactamase ?? ""):
                        {
                            field.BetaLactamase = loc_index;
                            break;
                        }

                    case var case29 when case29 == (CommonFields.Microbiology.ESBL ?? ""):
                        {
                            field.ESBL = loc_index;
                            break;
                        }

                    // Both "MECA" and the MRSA screening test name land in MRSAScreeningTest, so
                    // whichever appears later in the table is kept.
                    case "MECA":
                    case var case30 when case30 == (CommonFields.Microbiology.MrsaScreeningTest ?? ""):
                        {
                            field.MRSAScreeningTest = loc_index;
                            break;
                        }

                    case var case32 when case32 == (CommonFields.Microbiology.CarbapenemResistance ?? ""):
                        {
                            field.Carbapenemase = loc_index;
                            break;
                        }

                    case var case33 when case33 == (CommonFields.Microbiology.InducibleClindamycinResistance ?? ""):
                        {
                            field.InducibleClindamycin = loc_index;
                            break;
                        }

                    case var case34 when case34 == (CommonFields.Microbiology.MRSA ?? ""):
                        {
                            field.MRSA = loc_index;
                            break;
                        }

                    case var case35 when case35 == (CommonFields.Microbiology.VRE ?? ""):
                        {
                            field.VRE = loc_index;
                            break;
                        }

                    case var case36 when case36 == (CommonFields.Microbiology.BLNAR ?? ""):
                        {
                            field.BLNAR = loc_index;
                            break;
                        }

                    case var case37 when case37 == (CommonFields.Microbiology.AmpC ?? ""):
                        {
                            field.AmpC = loc_index;
                            break;
                        }

                    case var case38 when case38 == (VetFields.DataYear ?? ""):
                        {
                            field.DataYear = loc_index;
                            break;
                        }

                    case var case39 when case39 == (VetFields.DataRepresentativeness ?? ""):
                        {
                            field.DataRepresentativeness = loc_index;
                            break;
                        }

                    case var case40 when case40 == (VetFields.SurveillanceProgram ?? ""):
                        {
                            field.SurveillanceProgram = loc_index;
                            break;
                        }

                    case var case41 when case41 == (CommonFields.Other.Comment ?? ""):
                        {
                            field.Comment = loc_index;
                            break;
                        }

                    case var case42 when case42 == (CommonFields.Microbiology.TestMethod ?? ""):
                        {
                            field.TestMethod = loc_index;
                            break;
                        }

                    case var case43 when case43 == (CommonFields.Microbiology.TestGuideline ?? ""):
                        {
                            field.TestGuideline = loc_index;
                            break;
                        }

                    default:
                        {
                            break;
                        }
                }
            }
            // Antibiotic is set to one past the highest index in the table, regardless of which
            // fields matched.
            field.Antibiotic = Information.UBound(Globals.BacLinkFields, 1) + 1;
        }

        /// <summary>
        /// Builds the export column list in the following slots. Slot 1 is the row-index INTEGER
        /// column. Slots from 2 hold the ExportField of each field whose
        /// ImportField.IncludeInExport is set, in table order. The next 105 slots are reserved for
        /// antibiotic columns. Index 0 is never filled.
        /// </summary>
        private static void DefineExportFileFields(ref DataField[] theExportFields, bool withAntibioticFields)
        {
            int k = Information.UBound(Globals.BacLinkFields, 1);
            // Sized for the row-index column plus every field, the most slots the copy loop can
            // use.
            theExportFields = new DataField[k + 1 + 1];
            int i;
            int result;
            int j = 1;

            theExportFields[j] = new DataField()
            {
                dbName = DatabaseHelper.RowIndexColumnName,
                dbType = "INTEGER"
            };
            var loopTo1 = Information.UBound(Globals.BacLinkFields, 1);
            for (i = 1; i <= loopTo1; i++)
            {
                if (Globals.BacLinkFields[i].ImportField.IncludeInExport)
                {
                    j = j + 1;
                    // j counts only included fields, so excluded fields leave no gaps in the list.
                    theExportFields[j] = Globals.BacLinkFields[i].ExportField;
                }
            }
            // With 40 fields of which 30 are included, j ends at 31, the array is resized to 137
            // entries and ABX1 to ABX105 occupy slots 32 to 136.
            result = 10 + 7 + 88;
            // 105 Antibiotic placeholders
            k = j + result;
            // Array.Resize keeps the filled entries; the 105 slots exist even when
            // withAntibioticFields is false, they are just not defined.
            Array.Resize(ref theExportFields, k + 1);
            if (withAntibioticFields)
            {
                var loopTo2 = 105; // Maximum Antibiotics plus Extra fields
                for (i = 1; i <= loopTo2; i++)
                {
                    var @as = j + i;
                    string argFName = "ABX" + Conversions.ToString(i);
                    int argFSize = 6;
                    string argFType = "TEXT";
                    string argFCaption = "ABX" + Conversions.ToString(i);
                    // Each placeholder is a six-character TEXT column whose name and caption are
                    // both ABX plus its number.
                    modDatabaseRoutines.DefineDataField(@as, ref theExportFields, argFName, argFSize, argFType, argFCaption, false);
                }
            }
        }

        /// <summary>
        /// Resolves one configured name for a file without a header row. Delimited formats expect
        /// "FIELD n" and set locFieldNumber to n. Fixed-column files expect a name starting with
        /// "COLUMN" or "COLUMNS", get start and length from GetFixedColumnStartAndLength, and take
        /// fixedColumnsCount as the number. Other formats change nothing. Exceptions go to
        /// SystemErrorHandler and are not rethrown.
        /// </summary>
        private static void MatchDataFieldsWithoutHeader(int fixedColumnsCount, ref string locFieldName, ref int locFieldNumber, ref int locFieldStartPosition, ref int locFieldLength)
        {
            // Used for files without headers
            int j;
            var loc_s = string.Empty;

            try
            {
                // Field with a name that is not in the file
                if (string.IsNullOrEmpty(locFieldName))
                {
                    return;
                }
                // Upper-casing goes through the ref parameter, so the caller's stored name changes
                // too.
                locFieldName = Strings.UCase(locFieldName);
                // loc_s stays empty when the name has no space, so "FIELD5" counts as neither a
                // field nor a column reference.
                j = Strings.InStr(locFieldName, " ");
                if (j != 0)
                {
                    loc_s = Strings.Left(Strings.Trim(locFieldName), j - 1);
                }

                switch (Globals.BaclinkConfig.ImportFile.FileFormat ?? "")
                {
                    case var @case when @case == (BacLinkInputFileFormats.TextDelimited ?? ""):
                    case "MICROSCAN (KENTAI)":
                    case var case2 when case2 == (BacLinkInputFileFormats.MEDITECH ?? ""):
                    case var case3 when case3 == (BacLinkInputFileFormats.MICLIS ?? ""):
                    case var case4 when case4 == (BacLinkInputFileFormats.Sunquest ?? ""):
                    case var case5 when case5 == (BacLinkInputFileFormats.SensititreExport ?? ""):
                        {
                            if ((loc_s ?? "") == "FIELD")
                            {
                                // "FIELD " is six characters, so reading from position 7 yields
                                // the number: "FIELD 12" gives 12; Conversion.Val gives 0 when no
                                // digits follow.
                                locFieldNumber = Convert.ToInt32(Conversion.Val(Strings.Mid(locFieldName, 7)));
                            }
                            else if (!Globals.BatchMode)
                            {
                                // In batch mode a bad definition is skipped silently and
                                // locFieldNumber keeps its earlier value.
                                _ = MessageBox.Show(locFieldName + "\r" + "\r" + Resources.ThereIsAnErrorInTheFieldDefinition);
                            }

                            break;
                        }

                    case var case6 when case6 == (BacLinkInputFileFormats.TextFixedColumns ?? ""):
                        {
                            if ((loc_s ?? "") == "COLUMN" || (loc_s ?? "") == "COLUMNS")
                            {
                                GetFixedColumnStartAndLength(locFieldName, ref locFieldStartPosition, ref locFieldLength);
                                // The field number comes from the caller's running count, not from
                                // the name.
                                locFieldNumber = fixedColumnsCount;
                            }

                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                bool endApp = false;
                MainModule.SystemErrorHandler(ex, nameof(MatchDataFieldsWithoutHeader), ModuleName, false, ref endApp);
            }
        }

        /// <summary>
        /// Looks up up to three names among the header fields in locSampleFileFields (indices 1 to
        /// its upper bound), ignoring case and surrounding spaces in the header. The primary match
        /// supplies number, start position and length; the second and third supply only a number.
        /// Names not found leave their outputs unchanged, and among duplicate headers the first
        /// occurrence wins.
        /// </summary>
        private static void MatchDataFieldsWithHeader(string locFieldName, ref int locFieldNumber, ref int locFieldStartPosition, ref int locFieldLength, ref Type_ImportNormalFields[] locSampleFileFields, [Optional, DefaultParameterValue("")] string locFieldTwoName, [Optional, DefaultParameterValue(0)] ref int locFieldTwoNumber, [Optional, DefaultParameterValue("")] string locFieldThreeName, [Optional, DefaultParameterValue(0)] ref int locFieldThreeNumber)
        {
            // used for delimited files with headers
            bool found = false;
            bool foundTwo = false;
            bool foundThree = false;
            int i;
            int loop_to;

            // Field with a name that is not in the file
            if (string.IsNullOrEmpty(locFieldName))
            {
                return;
            }
            loop_to = Information.UBound(locSampleFileFields, 1);
            for (i = 1; i <= loop_to; i++)
            {
                ref Type_ImportNormalFields localLocSampleFileFields = ref locSampleFileFields[i];
                // Because of the else-if chain, each header column is assigned to at most one of
                // the three names.
                if (found == false & StringComparer.InvariantCultureIgnoreCase.Equals(locFieldName, Strings.Trim(locSampleFileFields[i].LocalFieldName)))
                {
                    found = true;
                    locFieldNumber = i;
                    locFieldStartPosition = localLocSampleFileFields.LocalStartPosition;
                    locFieldLength = localLocSampleFileFields.LocalFieldLength;
                    // With no extra names the scan ends at the first hit; otherwise it continues
                    // until all three are found or the header ends.
                    if (string.IsNullOrEmpty(locFieldTwoName) && string.IsNullOrEmpty(locFieldThreeName))
                    {
                        // No second or third field to look for
                        break;
                    }
                }
                else if (foundTwo == false & !string.IsNullOrEmpty(locFieldTwoName) && StringComparer.InvariantCultureIgnoreCase.Equals(locFieldTwoName, Strings.Trim(locSampleFileFields[i].LocalFieldName)))
                {
                    foundTwo = true;
                    locFieldTwoNumber = i;
                }
                else if (foundThree == false & !string.IsNullOrEmpty(locFieldThreeName) && StringComparer.InvariantCultureIgnoreCase.Equals(locFieldThreeName, Strings.Trim(locSampleFileFields[i].LocalFieldName)))
                {
                    foundThree = true;
                    locFieldThreeNumber = i;
                }
                // foundTwo and foundThree stay false for empty names, so this exit fires only when
                // all three names were given and matched.
                if (found & foundTwo & foundThree)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Passes every main field, then each drug's name, result, qualitative result and MIC
        /// modifier, to MatchDataFieldsWithoutHeader with a running count, which becomes the field
        /// number in fixed-column files.
        /// </summary>
        private static void MatchDataFieldNamesWithoutHeader()
        {
            // Used for files without headers.

            try
            {
                int i;
                int number = 0;
                int loop_to = Information.UBound(Globals.BacLinkFields, 1);
                for (i = 1; i <= loop_to; i++)
                {
                    ref Type_ImportNormalFields local_import_field = ref Globals.BacLinkFields[i].ImportField;
                    // The count advances for every main field, even one with an empty name. With 3
                    // main fields and one drug in a fixed-column file, VariableSequence off and no
                    // modifier, the fields get 1 to 3 and the drug result gets 4.
                    number = number + 1;
                    MatchDataFieldsWithoutHeader(number, ref local_import_field.LocalFieldName, ref local_import_field.LocalFieldNumber, ref local_import_field.LocalStartPosition, ref local_import_field.LocalFieldLength);
                }

                int loop_to1 = Information.UBound(Globals.ImportFileDrugs, 1);
                for (i = 1; i <= loop_to1; i++)
                {
                    // if false in fixed columns then do not search for names
                    ref Type_ImportAntibioticFields local_importFile = ref Globals.ImportFileDrugs[i];
                    // Drug name fields are numbered and matched only when VariableSequence is set.
                    if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                    {
                        number = number + 1;
                        MatchDataFieldsWithoutHeader(number, ref local_importFile.DrugNameField, ref local_importFile.DrugNameFieldNumber, ref local_importFile.DrugNameStartPosition, ref local_importFile.DrugNameLength);
                    }
                    // The drug result is always matched, so each drug consumes at least one
                    // number.
                    number = number + 1;
                    MatchDataFieldsWithoutHeader(number, ref local_importFile.DrugResultField, ref local_importFile.DrugResultFieldNumber, ref local_importFile.DrugResultStartPosition, ref local_importFile.DrugResultLength);
                    // Don't match the qualitative fields for file types not in the match file.

                    switch (Globals.BaclinkConfig.ImportFile.FileFormat ?? "")
                    {
                        // Qualitative result fields get a number only for these four formats.
                        case "MICROSCAN (KENTAI)":
                        case var case1 when case1 == (BacLinkInputFileFormats.MEDITECH ?? ""):
                        case var case2 when case2 == (BacLinkInputFileFormats.Sunquest ?? ""):
                        case var case3 when case3 == (BacLinkInputFileFormats.SensititreExport ?? ""):
                            {
                                number = number + 1;
                                MatchDataFieldsWithoutHeader(number, ref local_importFile.DrugQualResultField, ref local_importFile.DrugQualResultFieldNumber, ref local_importFile.DrugQualResultStartPosition, ref local_importFile.DrugQualResultLength);
                                break;
                            }
                    }
                    // A MIC modifier is matched and numbered only when a name is configured.
                    if (!string.IsNullOrEmpty(local_importFile.DrugMicModifierFieldName))
                    {
                        number = number + 1;
                        MatchDataFieldsWithoutHeader(number, ref local_importFile.DrugMicModifierFieldName, ref local_importFile.DrugMicModifierFieldNumber, ref local_importFile.DrugMicModifierStartPosition, ref local_importFile.DrugMicModifierLength);
                    }
                }
            }
            catch (Exception ex)
            {
                var endApp = default(bool);
                MainModule.SystemErrorHandler(ex, nameof(MatchDataFieldNamesWithoutHeader), ModuleName, false, ref endApp);
            }
        }

        /// <summary>
        /// Matches every main field, with its second and third alternative names, against the
        /// header fields. Each drug's name, result, qualitative result and MIC modifier are matched
        /// the same way. Results are written directly into the global tables.
        /// </summary>
        private static void MatchDataFieldNamesWithHeader(Type_ImportNormalFields[] sampleFileFields)
        {
            // used for delimited files with headers
            int i, loop_to, loop_to1;
            try
            {
                // Main fields
                loop_to = Information.UBound(Globals.BacLinkFields, 1);
                for (i = 1; i <= loop_to; i++)
                {
                    ref Type_ImportNormalFields local_import_field = ref (Globals.BacLinkFields[i].ImportField);
                    // Main fields pass their second and third names, so LocalFieldTwoNumber and
                    // LocalFieldThreeNumber are filled here too.
                    MatchDataFieldsWithHeader(local_import_field.LocalFieldName, ref local_import_field.LocalFieldNumber, ref local_import_field.LocalStartPosition, ref local_import_field.LocalFieldLength, ref sampleFileFields, local_import_field.LocalFieldTwoName, ref local_import_field.LocalFieldTwoNumber, local_import_field.LocalFieldThreeName, ref local_import_field.LocalFieldThreeNumber);
                }

                // Drug fields
                loop_to1 = Information.UBound(Globals.ImportFileDrugs, 1);
                for (i = 1; i <= loop_to1; i++)
                {
                    // if false in fixed columns then do not search for names
                    if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                    {
                        // Drug name fields, with their second and third names, are looked up only
                        // when VariableSequence is set.
                        MatchDataFieldsWithHeader(Globals.ImportFileDrugs[i].DrugNameField, ref Globals.ImportFileDrugs[i].DrugNameFieldNumber, ref Globals.ImportFileDrugs[i].DrugNameStartPosition, ref Globals.ImportFileDrugs[i].DrugNameLength, ref sampleFileFields, Globals.ImportFileDrugs[i].DrugNameTwoField, ref Globals.ImportFileDrugs[i].DrugNameTwoFieldNumber, Globals.ImportFileDrugs[i].DrugNameThreeField, ref Globals.ImportFileDrugs[i].DrugNameThreeFieldNumber);
                    }

                    // unusedFieldNumber absorbs the second and third outputs; with empty names
                    // those branches never match, so it is never written.
                    int unusedFieldNumber = 0;
                    MatchDataFieldsWithHeader(Globals.ImportFileDrugs[i].DrugResultField, ref Globals.ImportFileDrugs[i].DrugResultFieldNumber, ref Globals.ImportFileDrugs[i].DrugResultStartPosition, ref Globals.ImportFileDrugs[i].DrugResultLength, ref sampleFileFields, "", ref unusedFieldNumber, "", ref unusedFieldNumber);

                    // Qualitative result
                    if (!string.IsNullOrEmpty(Globals.ImportFileDrugs[i].DrugQualResultField))
                    {
                        // The qualitative result is looked up only when a name is configured,
                        // unlike the no-header path, which decides by file format.
                        MatchDataFieldsWithHeader(Globals.ImportFileDrugs[i].DrugQualResultField, ref Globals.ImportFileDrugs[i].DrugQualResultFieldNumber, ref Globals.ImportFileDrugs[i].DrugQualResultStartPosition, ref Globals.ImportFileDrugs[i].DrugQualResultLength, ref sampleFileFields, "", ref unusedFieldNumber, "", ref unusedFieldNumber);
                    }

                    // MIC modifier
                    if (!string.IsNullOrEmpty(Globals.ImportFileDrugs[i].DrugMicModifierFieldName))
                    {
                        MatchDataFieldsWithHeader(Globals.ImportFileDrugs[i].DrugMicModifierFieldName, ref Globals.ImportFileDrugs[i].DrugMicModifierFieldNumber, ref Globals.ImportFileDrugs[i].DrugMicModifierStartPosition, ref Globals.ImportFileDrugs[i].DrugMicModifierLength, ref sampleFileFields, "", ref unusedFieldNumber, "", ref unusedFieldNumber);
                    }
                }
            }
            catch (Exception ex)
            {
                var endApp = default(bool);
                MainModule.SystemErrorHandler(ex, nameof(MatchDataFieldNamesWithHeader), ModuleName, false, ref endApp);
                // Unlike the no-header matcher, the handler's endApp result is copied into
                // Globals.UserCancelConversion.
                Globals.UserCancelConversion = endApp;
            }
        }
    }
}
