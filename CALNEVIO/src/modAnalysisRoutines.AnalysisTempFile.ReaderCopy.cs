/*
 * Builds one row of the temporary analysis table from one source record, writing each value into
 * the insert command's parameters in reader order. Text values are cut to the column length,
 * trimmed and blanked to NULL. Organism codes are matched to their standard code, and a numeric
 * specimen type can replace the text one. After the loop it fills the computed age-group and
 * infection-origin columns and supplies a missing patient ID. When patient-info protection is on,
 * it then hashes, deletes, shifts or coarsens fields before running the insert.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Field definitions for the lab columns, read from index 1 up to the upper bound, so slot
        /// 0 is never used by this method.
        /// </summary>
        public static DataField[] m1_AnalysisLabDataFields;
        /// <summary>
        /// Parallel to m1_AnalysisLabDataFields by index; FieldFoundInFile decides whether a field
        /// has a reader column and an insert parameter.
        /// </summary>
        public static DataFieldOtherInfo[] m1_AnalysisLabDataFieldsOtherInfo;

        /// <summary>
        /// When set and the age-group position is non-zero, a computed age-group value is written
        /// after the read columns.
        /// </summary>
        private static bool s_calculateAgeGroupRows;
        /// <summary>
        /// When set and the hospital-day position is non-zero, a computed infection-origin value is
        /// written after the read columns and any age group.
        /// </summary>
        private static bool s_calculateHospitalDayRows;
        /// <summary>
        /// Positions of core fields within m1_AnalysisLabDataFields; the code treats 0 as "field
        /// not defined".
        /// </summary>
        private static readonly CoreFieldPositions s_labFieldsFieldNumber;

        /// <summary>
        /// Expects reader columns and insert parameters to follow the order of the found fields,
        /// with any computed columns after them. Every value is staged into parameters first,
        /// because later steps (specimen override, patient ID, hashing, deletion) overwrite
        /// parameters already set.
        /// </summary>
        private static void AddRecordToAnalysisTempFile(IDataReader reader, SQLiteCommand insertCommand)
        {
            string patientId = string.Empty;
            string lastName = string.Empty;
            string firstName = string.Empty;
            string fullName = string.Empty;
            string specimenNumber = string.Empty;
            // Set once a valid numeric specimen type is seen; from then on the text specimen type
            // is left untruncated, and after the loop it is replaced by specimenTypeFromNumeric.
            bool overrideSpecimenTypeString = false;
            string specimenTypeFromNumeric = string.Empty;
            int labSpecimenTypeNumber = 0;
            string wardTypeCode = string.Empty;
            // DateTime.MinValue serves as "no date" throughout, so these defaults mean the date
            // was absent or removed.
            DateTime specimenDate = default;
            DateTime admissionDate = default;
            DateTime dateOfBirth = default;
            DateTime dateOfEntry = default;
            string ageAtTimeOfCollection = string.Empty;
            // Map a field's dbName to its shared reader/parameter position, and to its position in
            // m1_AnalysisLabDataFields; Add throws if two found fields share a dbName.
            Dictionary<string, int> databaseNamesToReaderIndex = new Dictionary<string, int>();
            Dictionary<string, int> databaseNamesToLabFieldsIndex = new Dictionary<string, int>();

            int readerIndex = 0;
            // Information.UBound gives the highest index, so the loop covers slots 1 through the
            // last.
            for (int fieldCount = 1; fieldCount <= Information.UBound(m1_AnalysisLabDataFields, 1); fieldCount++)
            {
                if (!m1_AnalysisLabDataFieldsOtherInfo[fieldCount].FieldFoundInFile)
                {
                    continue;
                }

                // readerIndex advances only for found fields, so the n-th found field is both
                // reader column n and parameter n.
                databaseNamesToReaderIndex.Add(m1_AnalysisLabDataFields[fieldCount].dbName, readerIndex);
                databaseNamesToLabFieldsIndex.Add(m1_AnalysisLabDataFields[fieldCount].dbName, fieldCount);

                switch (m1_AnalysisLabDataFields[fieldCount].dbType)
                {
                    // Text and Antibiotic fields go through the same trimming and NULL handling.
                    case var textType when textType == FieldTypes.Text:
                    case var antibioticType when antibioticType == FieldTypes.Antibiotic:
                        string fieldValue = DatabaseHelper.NullSafeString(reader[readerIndex]);
                        switch (m1_AnalysisLabDataFields[fieldCount].dbName)
                        {
                            case var @case when @case == CommonFields.Specimen.SpecimenType:
                                // Truncation depends on field order: if the numeric type came
                                // earlier and set the flag, the text is kept whole; either way the
                                // parameter is overwritten after the loop.
                                if (!overrideSpecimenTypeString)
                                {
                                    // Cut before trimming, so leading spaces count against the
                                    // length: with length 5, "  ABCDE" becomes "  ABC" and then
                                    // "ABC".
                                    if (fieldValue.Length > m1_AnalysisLabDataFields[fieldCount].dbLength)
                                    {
                                        fieldValue = fieldValue.Substring(0, m1_AnalysisLabDataFields[fieldCount].dbLength);
                                    }

                                    fieldValue = fieldValue.Trim();
                                }

                                break;

                            default:
                                if (fieldValue.Length > m1_AnalysisLabDataFields[fieldCount].dbLength)
                                {
                                    fieldValue = fieldValue.Substring(0, m1_AnalysisLabDataFields[fieldCount].dbLength);
                                }

                                fieldValue = fieldValue.Trim();
                                switch (m1_AnalysisLabDataFields[fieldCount].dbName)
                                {
                                    case var case1 when case1 == CommonFields.Origin.FirstName:
                                        {
                                            firstName = fieldValue;
                                            break;
                                        }

                                    case var case2 when case2 == CommonFields.Origin.LastName:
                                        {
                                            lastName = fieldValue;
                                            break;
                                        }

                                    case var case3 when case3 == CommonFields.Origin.FullName:
                                        {
                                            fullName = fieldValue;
                                            break;
                                        }

                                    case var case4 when case4 == CommonFields.Origin.PatientID:
                                        {
                                            patientId = fieldValue;
                                            break;
                                        }

                                    case var case5 when case5 == CommonFields.Specimen.SpecimenNumber:
                                        {
                                            specimenNumber = fieldValue;
                                            break;
                                        }

                                    case var case6 when case6 == CommonFields.Location.WardType:
                                        {
                                            wardTypeCode = fieldValue;
                                            break;
                                        }

                                    case var case7 when case7 == CommonFields.Origin.Age:
                                        {
                                            ageAtTimeOfCollection = fieldValue;
                                            break;
                                        }

                                    case var case8 when case8 == CommonFields.Hidden.SpecimenTypeNumeric:
                                        {
                                            // Only whole numbers from 1 up to the upper bound of
                                            // the position list are used; anything else leaves the
                                            // text specimen type in place.
                                            if (int.TryParse(fieldValue, out labSpecimenTypeNumber) && labSpecimenTypeNumber > 0 && labSpecimenTypeNumber <= Information.UBound(Globals.s_specimenTypeNumberListPositions, 1))
                                            {
                                                // A value of 90 is skipped, so no override is set.
                                                if (labSpecimenTypeNumber != 90)
                                                {
                                                    switch (labSpecimenTypeNumber)
                                                    {
                                                        // Code 20 takes the specimen at list position 18,
                                                        // not position 20.
                                                        case 20:
                                                            {
                                                                specimenTypeFromNumeric = DatabaseHelper.NullSafeString(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode).Trim();
                                                                overrideSpecimenTypeString = true;
                                                                break;
                                                            }

                                                        default:
                                                            {
                                                                // For example, value 7 looks up
                                                                // s_specimenTypeNumberListPositions[7] and takes
                                                                // that specimen's trimmed SpecimenCode.
                                                                specimenTypeFromNumeric = DatabaseHelper.NullSafeString(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[labSpecimenTypeNumber]].SpecimenCode).Trim();
                                                                overrideSpecimenTypeString = true;
                                                                break;
                                                            }
                                                    }
                                                }
                                            }

                                            break;
                                        }

                                    case var case9 when case9 == CommonFields.Microbiology.Organism:
                                        {
                                            Organism organismID = default(Organism);
                                            organismID.Initialize();
                                            organismID.Code = fieldValue;
                                            // MatchOrganism may rewrite Code through ref; the
                                            // stored text changes only when a match is found and
                                            // the matched code differs, so unmatched codes are
                                            // kept as typed.
                                            if (CodeLookup.MatchOrganism(ref organismID, Globals.s_allOrganismsTable) && (fieldValue ?? "") != (organismID.Code ?? ""))
                                            {
                                                fieldValue = organismID.Code;
                                            }

                                            break;
                                        }
                                }

                                break;
                        }

                        // The age-group slot gets no value here; it is filled from the computed
                        // age group after the loop.
                        if (fieldCount == s_labFieldsFieldNumber.AgeGroup)
                        {
                            break;
                        }

                        // Blank text is stored as NULL, not an empty string.
                        if (string.IsNullOrEmpty(fieldValue))
                        {
                            insertCommand.Parameters[readerIndex].Value = DBNull.Value;
                            break;
                        }

                        insertCommand.Parameters[readerIndex].Value = fieldValue;
                        break;

                    case var dateType when dateType == FieldTypes.Date_:
                        var dateValue = DatabaseHelper.NullSafeDate(reader[readerIndex]);
                        if (Globals.s_analysisOptions.EncryptPatientInfo)
                        {
                            // The shift is applied before the empty check, so every found date,
                            // including date of birth, is shifted.
                            dateValue = DateTimeExtensions.ApplyDateShift(dateValue, Globals.Laboratory.EncryptionSettings.AddOrSubtractDays, Globals.Laboratory.EncryptionSettings.AddDays, Globals.Laboratory.EncryptionSettings.ShiftDays);
                        }

                        if (dateValue == DateTime.MinValue)
                        {
                            insertCommand.Parameters[readerIndex].Value = DBNull.Value;
                        }
                        else
                        {
                            // Date of birth is skipped here because it has its own protection
                            // option, applied after the loop.
                            if (Globals.s_analysisOptions.EncryptPatientInfo && (m1_AnalysisLabDataFields[fieldCount].dbName ?? "") != (CommonFields.Origin.DateOfBirth ?? ""))
                            {
                                switch (Globals.Laboratory.EncryptionSettings.OtherDateProtection ?? "")
                                {
                                    case var @case when @case == DataProtectionConfiguration.DateProtectionOptions.Delete:
                                        {
                                            // After deletion, the check below stores NULL.
                                            dateValue = DateTime.MinValue;
                                            break;
                                        }

                                    case var case1 when case1 == DataProtectionConfiguration.DateProtectionOptions.MonthAndYear:
                                        {
                                            // Keeps year and month and sets the day to the 1st;
                                            // YearOnly below also sets the month to January.
                                            dateValue = new DateTime(dateValue.Year, dateValue.Month, 1);
                                            break;
                                        }

                                    case var case2 when case2 == DataProtectionConfiguration.DateProtectionOptions.YearOnly:
                                        {
                                            dateValue = new DateTime(dateValue.Year, 1, 1);
                                            break;
                                        }
                                }
                            }

                            if (dateValue == DateTime.MinValue)
                            {
                                insertCommand.Parameters[readerIndex].Value = DBNull.Value;
                            }
                            else
                            {
                                insertCommand.Parameters[readerIndex].Value = dateValue;
                            }

                            // The captured dates are the shifted and coarsened values, so the
                            // infection-origin calculation and the HIPAA/Captura reference date
                            // see protected dates, and MinValue where a date was deleted.
                            switch (m1_AnalysisLabDataFields[fieldCount].dbName ?? "")
                            {
                                case var case3 when case3 == CommonFields.Specimen.SpecimenDate:
                                    {
                                        specimenDate = dateValue;
                                        break;
                                    }

                                case var case4 when case4 == CommonFields.Location.DateOfAdmission:
                                    {
                                        admissionDate = dateValue;
                                        break;
                                    }

                                case var case5 when case5 == CommonFields.Origin.DateOfBirth:
                                    {
                                        dateOfBirth = dateValue;
                                        break;
                                    }

                                case var case6 when case6 == CommonFields.Hidden.DateOfDataEntry:
                                    {
                                        dateOfEntry = dateValue;
                                        break;
                                    }
                            }
                        }

                        break;
                }

                readerIndex++;
            }

            // Overwrites whatever the loop put in the specimen type parameter, whatever the column
            // order, but only when that column was found.
            if (overrideSpecimenTypeString && s_labFieldsFieldNumber.SpecimenType > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenType].FieldFoundInFile)
            {
                insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Specimen.SpecimenType]].Value = specimenTypeFromNumeric;
            }

            if (s_calculateAgeGroupRows && s_labFieldsFieldNumber.AgeGroup > 0)
            {
                // Computed from the age text as read, before any age protection; the parameter
                // used is the one right after the last read column.
                insertCommand.Parameters[readerIndex].Value = CalculateAgeGroup(ageAtTimeOfCollection);
                readerIndex += 1;
            }

            if (s_calculateHospitalDayRows && s_labFieldsFieldNumber.HospitalDay > 0)
            {
                string infOrigin = string.Empty;
                // Infection origin is read by column name, and only when that column was found;
                // otherwise an empty string is passed.
                if (s_labFieldsFieldNumber.SOLVORA_InfectionOrigin > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SOLVORA_InfectionOrigin].FieldFoundInFile)
                {
                    infOrigin = DatabaseHelper.NullSafeString(reader[CommonFields.Location.InfectionOrigin]);
                }

                // Written to the parameter after the age group (or straight after the read columns
                // if no age group was added).
                var infectionOrigin = CalculateGLASSInfectionOrigin(admissionDate, specimenDate, wardTypeCode, infOrigin);
                insertCommand.Parameters[readerIndex].Value = infectionOrigin;
            }

            // Runs only when the patient ID column exists and the record's ID is blank or
            // whitespace.
            if (s_labFieldsFieldNumber.PatientNumber > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.PatientNumber].FieldFoundInFile && string.IsNullOrWhiteSpace(patientId))
            {
                // For Swedish labs the specimen number stands in as the patient ID; otherwise an
                // ID is built from the name fields, capped at the column length.
                if (Globals.Laboratory.CountryCode == "SWE" && !string.IsNullOrWhiteSpace(specimenNumber))
                {
                    patientId = specimenNumber;
                }
                else
                {
                    patientId = modDatabaseTools.GeneratePatientIDFromName(firstName, lastName, fullName, m1_AnalysisLabDataFields[s_labFieldsFieldNumber.PatientNumber].dbLength);
                }

                // An ID that comes back empty leaves the parameter as set in the loop (NULL for
                // blank text).
                if (!string.IsNullOrEmpty(patientId))
                {
                    insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.PatientID]].Value = patientId;
                }
            }

            // This runs after all values, overrides and generated IDs are in place, so protection
            // acts on the final parameter values.
            if (Globals.s_analysisOptions.EncryptPatientInfo)
            {
                // Intersect limits hashing to configured fields present in this record, and each
                // name is handled once.
                foreach (string dbName in databaseNamesToReaderIndex.Keys.Intersect(Globals.Laboratory.EncryptionSettings.EncryptedFields))
                {
                    string fieldValue = DatabaseHelper.NullSafeString(insertCommand.Parameters[databaseNamesToReaderIndex[dbName]].Value);
                    if (!string.IsNullOrEmpty(fieldValue))
                    {
                        // The hash length is the smaller of the column length and the configured
                        // length, and the numeric specimen type is passed as well. The secret
                        // word, laboratory code and country code are joined into one key string.
                        insertCommand.Parameters[databaseNamesToReaderIndex[dbName]].Value = modDatabaseTools.HashString(fieldValue, Math.Min(m1_AnalysisLabDataFields[databaseNamesToLabFieldsIndex[dbName]].dbLength, Globals.Laboratory.EncryptionSettings.EncryptedFieldLength), labSpecimenTypeNumber, Globals.Laboratory.EncryptionSettings.SecretWord + Globals.Laboratory.LaboratoryCode + Globals.Laboratory.CountryCode, Globals.Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue, Globals.Laboratory.EncryptionSettings.HexadecimalProtectedValue);
                    }
                }

                // Deletion comes after hashing, so a field in both lists ends up NULL.
                foreach (var dbName in databaseNamesToReaderIndex.Keys.Intersect(Globals.Laboratory.EncryptionSettings.DeletedFields))
                {
                    insertCommand.Parameters[databaseNamesToReaderIndex[dbName]].Value = DBNull.Value;
                }

                // Only for a birth date that was found and is non-empty; if the option matches
                // none of the cases, the parameter keeps the value written in the loop.
                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.DateOfBirth].FieldFoundInFile && dateOfBirth != DateTime.MinValue)
                {
                    switch (Globals.Laboratory.EncryptionSettings.DateOfBirthProtection ?? "")
                    {
                        case var @case when @case == DataProtectionConfiguration.DateProtectionOptions.Delete:
                            {
                                insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.DateOfBirth]].Value = DBNull.Value;
                                break;
                            }

                        case var case1 when case1 == DataProtectionConfiguration.DateProtectionOptions.MonthAndYear:
                            {
                                insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.DateOfBirth]].Value = new DateTime(dateOfBirth.Year, dateOfBirth.Month, 1);
                                break;
                            }

                        case var case2 when case2 == DataProtectionConfiguration.DateProtectionOptions.YearOnly:
                            {
                                insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.DateOfBirth]].Value = new DateTime(dateOfBirth.Year, 1, 1);
                                break;
                            }

                        case var case3 when case3 == DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa:
                        case var case4 when case4 == DataProtectionConfiguration.DateProtectionOptions.YearOfBirthCaptura:
                            {
                                DateTime hipaaDate;
                                // The reference date is the specimen date, else the data-entry
                                // date, else MinValue when neither exists.
                                if (specimenDate == DateTime.MinValue && dateOfEntry == DateTime.MinValue)
                                {
                                    hipaaDate = DateTime.MinValue;
                                }
                                else if (specimenDate != DateTime.MinValue)
                                {
                                    hipaaDate = specimenDate;
                                }
                                else
                                {
                                    hipaaDate = dateOfEntry;
                                }

                                DateTime capturedDate;
                                // The HIPAA and Captura options share the reference-date logic and
                                // differ only in which conversion is called.
                                if ((Globals.Laboratory.EncryptionSettings.DateOfBirthProtection ?? "") == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? ""))
                                {
                                    capturedDate = DateTimeExtensions.ToHipaaDate(dateOfBirth, hipaaDate);
                                }
                                else
                                {
                                    capturedDate = DateTimeExtensions.ToCapturaDate(dateOfBirth, hipaaDate);
                                }

                                // A conversion result of MinValue is stored as NULL.
                                if (capturedDate == DateTime.MinValue)
                                {
                                    insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.DateOfBirth]].Value = DBNull.Value;
                                }
                                else
                                {
                                    insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.DateOfBirth]].Value = capturedDate;
                                }

                                break;
                            }
                    }
                }

                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Age].FieldFoundInFile)
                {
                    // NoChange keeps the loop's value, and Delete clears it; every other option
                    // reparses the age text as read.
                    switch (Globals.Laboratory.EncryptionSettings.AgeProtection ?? "")
                    {
                        case var @case when @case == DataProtectionConfiguration.AgeProtectionOptions.Delete:
                            {
                                insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.Age]].Value = DBNull.Value;
                                break;
                            }

                        case var noChange when noChange == DataProtectionConfiguration.AgeProtectionOptions.NoChange:
                            {
                                break;
                            }

                        default:
                            {
                                int ageInYears;
                                // Only whole-number ages are capped; text such as "3 months" fails
                                // to parse and is stored as "0".
                                if (int.TryParse(ageAtTimeOfCollection, out ageInYears))
                                {
                                    switch (Globals.Laboratory.EncryptionSettings.AgeProtection ?? "")
                                    {
                                        case var case1 when case1 == DataProtectionConfiguration.AgeProtectionOptions.AgeInYears:
                                            {
                                                // AgeInYears writes the parsed text back as it was
                                                // read; an option not listed here leaves the
                                                // parameter unchanged.
                                                insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.Age]].Value = ageAtTimeOfCollection;
                                                break;
                                            }

                                        case var case2 when case2 == DataProtectionConfiguration.AgeProtectionOptions.AgeHipaa:
                                            {
                                                // An age above the limit is replaced by the limit
                                                // itself, so all older ages share one value; ages at
                                                // or below it are written as read.
                                                if (ageInYears > DateTimeExtensions.MaxHipaaAge)
                                                {
                                                    insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.Age]].Value = DateTimeExtensions.MaxHipaaAge.ToString();
                                                }
                                                else
                                                {
                                                    insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.Age]].Value = ageAtTimeOfCollection;
                                                }

                                                break;
                                            }

                                        case var case3 when case3 == DataProtectionConfiguration.AgeProtectionOptions.AgeCaptura:
                                            {
                                                if (ageInYears > DateTimeExtensions.MaxCapturaAge)
                                                {
                                                    insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.Age]].Value = DateTimeExtensions.MaxCapturaAge.ToString();
                                                }
                                                else
                                                {
                                                    insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.Age]].Value = ageAtTimeOfCollection;
                                                }

                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    insertCommand.Parameters[databaseNamesToReaderIndex[CommonFields.Origin.Age]].Value = 0.ToString();
                                }

                                break;
                            }
                    }
                }
            }

            // Inserts a single row for this record using the parameter values as they stand.
            insertCommand.ExecuteNonQuery();
        }
    }
}
