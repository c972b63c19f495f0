/*
 * Builds one row of the analysis temp table from a record's values and inserts it through a
 * prepared SQLite command whose parameters are filled by position, not by name. The fields in
 * m1_AnalysisLabDataFields are walked in system order. Each field found in the file takes the next
 * parameter slot and has its text or date value normalized. Captured values such as names, IDs,
 * specimen data and dates then drive the computed age group and GLASS infection origin, which are
 * appended after the looped slots, and a generated patient ID when none was supplied. When patient
 * info protection is on, parameters are then hashed, deleted or coarsened before the insert runs.
 * A separate helper raises ReportProgress with either the current file name or a caller-supplied
 * message.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Fills every parameter of insertCommand for one record and executes it. recordValues is
        /// keyed by dbName, and insertCommand's parameters must be laid out in this order: the
        /// found fields in ascending system position, then the age group slot (if calculated), then
        /// the hospital day slot (if calculated).
        /// </summary>
        private static void AddRecordToAnalysisTempFile(Dictionary<string, object> recordValues, System.Data.SQLite.SQLiteCommand insertCommand)
        {
            // These locals carry values out of the field loop into the post-loop steps: patient ID
            // generation, specimen type override, age group, infection origin and protection. Each
            // is only set when its field is found and non-empty.
            string m_PatientID = string.Empty;
            string m_LastName = string.Empty;
            string m_FirstName = string.Empty;
            string m_FullName = string.Empty;
            string m_VAI_SpecimenRecord = string.Empty;
            bool m_SpecimenTypeFound = false;
            string m_SpecimenType = string.Empty;
            // m_IntVal is shared. It holds the numeric specimen type parsed in the loop, which is
            // later passed to HashString, and is overwritten only afterwards by the age parse.
            int m_IntVal = 0;
            string m_WardType = string.Empty;
            // A DateTime default equals DateTime.MinValue, so a date field that is absent or empty
            // leaves its local at MinValue. Later code tests for that value.
            DateTime m_DateOfAdmission = default;
            DateTime m_DateOfBirth = default;
            DateTime m_DateOfSpecimenCollection = default;
            DateTime m_DateOfEntry = default;
            string m_Age = string.Empty;
            Dictionary<string, int> databaseFieldPositions = new Dictionary<string, int>();
            Dictionary<string, int> systemFieldPositions = new Dictionary<string, int>(); // Needed for data protection where the database name does not reflect the field position in the system.
            // tempFieldIndex is the parameter slot. It advances once per field found in the file,
            // whatever the field's type, so it can differ from the system position fieldIndex.
            var tempFieldIndex = 0;
            // Starts at 1, so element 0 of m1_AnalysisLabDataFields is never processed. UBound is
            // inclusive, so the last element is processed.
            for (int @fieldIndex = 1, loopTo = Microsoft.VisualBasic.Information.UBound(m1_AnalysisLabDataFields, 1); @fieldIndex <= loopTo; @fieldIndex++)
            {
                if (m1_AnalysisLabDataFieldsOtherInfo[@fieldIndex].FieldFoundInFile)
                {
                    // Records where each dbName landed in both numbering schemes. A second found
                    // field with the same dbName would make Dictionary.Add throw.
                    databaseFieldPositions.Add(m1_AnalysisLabDataFields[@fieldIndex].dbName, tempFieldIndex);
                    systemFieldPositions.Add(m1_AnalysisLabDataFields[@fieldIndex].dbName, @fieldIndex);
                    // Only Text, Antibiotic and Date_ fields have a parameter assigned here. A
                    // found field of any other type still consumes a slot at the increment below,
                    // but this method assigns it no value.
                    switch (m1_AnalysisLabDataFields[@fieldIndex].dbType ?? "")
                    {
                        case var textType when textType == (TorroTec.FieldTypes.Text ?? "") || textType == (TorroTec.FieldTypes.Antibiotic ?? ""):
                            {
                                // Indexing recordValues by dbName requires every found field's
                                // dbName to be a key in the record dictionary.
                                var tempValue = DatabaseHelper.NullSafeString(recordValues[m1_AnalysisLabDataFields[@fieldIndex].dbName]);
                                switch (m1_AnalysisLabDataFields[@fieldIndex].dbName ?? "")
                                {
                                    case var @case when @case == (CommonFields.Specimen.SpecimenType ?? ""):
                                        {
                                            // When a specimen type code was already derived from
                                            // the numeric field, truncation and trimming are
                                            // skipped, because the parameter written below is
                                            // replaced by that code after the loop.
                                            if (!m_SpecimenTypeFound)
                                            {
                                                // Truncation happens before trimming, so leading
                                                // spaces count toward dbLength. With dbLength 5, "
                                                // ABCDEF" becomes "  ABC" and then "ABC".
                                                if (tempValue.Length > m1_AnalysisLabDataFields[@fieldIndex].dbLength)
                                                {
                                                    tempValue = Microsoft.VisualBasic.Strings.Left(tempValue, m1_AnalysisLabDataFields[@fieldIndex].dbLength);
                                                }

                                                tempValue = tempValue.Trim();
                                            }

                                            break;
                                        }

                                    default:
                                        {
                                            if (tempValue.Length > m1_AnalysisLabDataFields[@fieldIndex].dbLength)
                                            {
                                                tempValue = Microsoft.VisualBasic.Strings.Left(tempValue, m1_AnalysisLabDataFields[@fieldIndex].dbLength);
                                            }

                                            tempValue = tempValue.Trim();
                                            // After normalization, the trimmed value is captured
                                            // for the fields that later steps depend on.
                                            switch (m1_AnalysisLabDataFields[@fieldIndex].dbName ?? "")
                                            {
                                                case var case1 when case1 == (CommonFields.Origin.LastName ?? ""):
                                                    {
                                                        m_LastName = tempValue;
                                                        break;
                                                    }

                                                case var case2 when case2 == (CommonFields.Origin.FirstName ?? ""):
                                                    {
                                                        m_FirstName = tempValue;
                                                        break;
                                                    }

                                                // Matched by literal dbName and used only as an
                                                // input to patient ID generation.
                                                case "FULL_NAME":
                                                    {
                                                        m_FullName = tempValue;
                                                        break;
                                                    }

                                                case var case4 when case4 == (CommonFields.Origin.PatientID ?? ""):
                                                    {
                                                        m_PatientID = tempValue;
                                                        break;
                                                    }

                                                case var case5 when case5 == (CommonFields.Specimen.SpecimenNumber ?? ""):
                                                    {
                                                        m_VAI_SpecimenRecord = tempValue;
                                                        break;
                                                    }

                                                case var case6 when case6 == (CommonFields.Location.WardType ?? ""):
                                                    {
                                                        m_WardType = tempValue;
                                                        break;
                                                    }

                                                case var case7 when case7 == (CommonFields.Origin.Age ?? ""):
                                                    {
                                                        m_Age = tempValue;
                                                        break;
                                                    }

                                                case var case8 when case8 == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
                                                    {
                                                        // Rejects values that don't parse, values of 0 or
                                                        // below, and values above the position list's upper
                                                        // bound. For example "abc", "0" or a number past
                                                        // UBound leave the text specimen type untouched and
                                                        // m_SpecimenTypeFound false.
                                                        if (!int.TryParse(tempValue, out m_IntVal) || m_IntVal <= 0 || m_IntVal > Microsoft.VisualBasic.Information.UBound(Globals.s_specimenTypeNumberListPositions, 1))
                                                        {
                                                            break;
                                                        }

                                                        // The number indexes
                                                        // s_specimenTypeNumberListPositions, and the
                                                        // position found there indexes s_specimens. For
                                                        // example, 7 reads the code of
                                                        // s_specimens[s_specimenTypeNumberListPositions[7]].
                                                        switch (m_IntVal)
                                                        {
                                                            // Value 90 is ignored, so m_SpecimenTypeFound stays
                                                            // false and the text specimen type column keeps its
                                                            // own value.
                                                            case var case10 when case10 == 90:
                                                                {
                                                                    break;
                                                                }
                                                            // Don't process the "other specimen type number
                                                            case 20: // Handle the abscess code
                                                                {
                                                                    // Value 20 does not use position 20. It reads list
                                                                    // position 18 and takes that specimen's code.
                                                                    m_SpecimenType = DatabaseHelper.NullSafeString(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode).Trim();
                                                                    m_SpecimenTypeFound = true;
                                                                    break;
                                                                }

                                                            default:
                                                                {
                                                                    m_SpecimenType = DatabaseHelper.NullSafeString(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[m_IntVal]].SpecimenCode).Trim();
                                                                    m_SpecimenTypeFound = true;
                                                                    break;
                                                                }
                                                        }

                                                        break;
                                                    }

                                                case var case9 when case9 == (CommonFields.Microbiology.Organism ?? ""):
                                                    {
                                                        // Looks the organism code up in the full organisms
                                                        // table. MatchOrganism may rewrite Code through the
                                                        // ref parameter.
                                                        var organismToMatch = new Organism();
                                                        organismToMatch.Initialize();
                                                        organismToMatch.Code = tempValue;
                                                        if (CodeLookup.MatchOrganism(ref organismToMatch, Globals.s_allOrganismsTable))
                                                        {
                                                            // The stored value is replaced only when a match was
                                                            // found and its code differs. Unmatched codes are
                                                            // kept as read.
                                                            if ((tempValue ?? "") != (organismToMatch.Code ?? ""))
                                                            {
                                                                tempValue = organismToMatch.Code;
                                                            }
                                                        }

                                                        break;
                                                    }
                                            }

                                            break;
                                        }
                                }

                                // The AgeGroup field keeps its loop slot unassigned here. The
                                // calculated group is written after the loop into the slot that
                                // follows all looped fields.
                                if (@fieldIndex != s_labFieldsFieldNumber.AgeGroup)
                                {
                                    // Empty text, including text that became empty after trimming,
                                    // is stored as NULL rather than an empty string.
                                    if (string.IsNullOrEmpty(tempValue))
                                    {
                                        insertCommand.Parameters[tempFieldIndex].Value = DBNull.Value;
                                    }
                                    else
                                    {
                                        insertCommand.Parameters[tempFieldIndex].Value = tempValue;
                                    }
                                }

                                break;
                            }

                        case var dateType when dateType == (TorroTec.FieldTypes.Date_ ?? ""):
                            {
                                // With protection on, the shift is applied to every date field,
                                // including date of birth, before any coarsening.
                                var tempDate = DatabaseHelper.NullSafeDate(recordValues[m1_AnalysisLabDataFields[@fieldIndex].dbName]);
                                if (Globals.s_analysisOptions.EncryptPatientInfo)
                                {
                                    tempDate = DateTimeExtensions.ApplyDateShift(tempDate, Globals.Laboratory.EncryptionSettings.AddOrSubtractDays, Globals.Laboratory.EncryptionSettings.AddDays, Globals.Laboratory.EncryptionSettings.ShiftDays);
                                }

                                // A MinValue date is stored as NULL, and the captured locals below
                                // are left at their MinValue default.
                                if (tempDate == DateTime.MinValue)
                                {
                                    insertCommand.Parameters[tempFieldIndex].Value = DBNull.Value;
                                }
                                else
                                {
                                    if (Globals.s_analysisOptions.EncryptPatientInfo)
                                    {
                                        // Date of birth is skipped here because its protection
                                        // uses its own setting after the loop. Every other date
                                        // follows OtherDateProtection.
                                        switch (m1_AnalysisLabDataFields[@fieldIndex].dbName ?? "")
                                        {
                                            case var @case when @case == (CommonFields.Origin.DateOfBirth ?? ""):
                                                {
                                                    break;
                                                }
                                            // Dealt with below
                                            default:
                                                {
                                                    // MonthAndYear moves a date on day 19 of month 7 to
                                                    // day 1 of month 7, and YearOnly moves it to day 1
                                                    // of month 1 in the same year. An option matching
                                                    // none of these leaves the shifted date as it is.
                                                    switch (Globals.Laboratory.EncryptionSettings.OtherDateProtection ?? "")
                                                    {
                                                        case var case13 when case13 == (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""):
                                                            {
                                                                tempDate = DateTime.MinValue;
                                                                break;
                                                            }

                                                        case var case14 when case14 == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""):
                                                            {
                                                                tempDate = new DateTime(tempDate.Year, tempDate.Month, 1);
                                                                break;
                                                            }

                                                        case var case15 when case15 == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""):
                                                            {
                                                                tempDate = new DateTime(tempDate.Year, 1, 1);
                                                                break;
                                                            }
                                                    }

                                                    break;
                                                }
                                        }
                                    }

                                    // Checked again because the Delete option turns the date into
                                    // MinValue, which must reach the column as NULL.
                                    if (tempDate == DateTime.MinValue)
                                    {
                                        insertCommand.Parameters[tempFieldIndex].Value = DBNull.Value;
                                    }
                                    else
                                    {
                                        insertCommand.Parameters[tempFieldIndex].Value = tempDate;
                                    }

                                    // The locals capture the protected value, not the raw one.
                                    // With OtherDateProtection set to Delete, for example, the
                                    // specimen, admission and entry locals stay MinValue, and this
                                    // feeds the infection origin and the date of birth reference
                                    // date.
                                    switch (m1_AnalysisLabDataFields[@fieldIndex].dbName ?? "")
                                    {
                                        case var case16 when case16 == (CommonFields.Specimen.SpecimenDate ?? ""):
                                            {
                                                m_DateOfSpecimenCollection = tempDate;
                                                break;
                                            }

                                        case var case17 when case17 == (CommonFields.Location.DateOfAdmission ?? ""):
                                            {
                                                m_DateOfAdmission = tempDate;
                                                break;
                                            }

                                        case var case18 when case18 == (CommonFields.Origin.DateOfBirth ?? ""):
                                            {
                                                m_DateOfBirth = tempDate;
                                                break;
                                            }

                                        case var case19 when case19 == (CommonFields.Hidden.DateOfDataEntry ?? ""):
                                            {
                                                m_DateOfEntry = tempDate;
                                                break;
                                            }
                                    }
                                }

                                break;
                            }
                    }

                    // Advances only for found fields, keeping the slot numbering dense in
                    // found-field order.
                    tempFieldIndex += 1;
                }
            }

            // The code derived from the numeric specimen type replaces whatever the text specimen
            // type column received in the loop, but only when that column exists in the file.
            if (m_SpecimenTypeFound && s_labFieldsFieldNumber.SpecimenType > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenType].FieldFoundInFile)
            {
                insertCommand.Parameters[databaseFieldPositions[CommonFields.Specimen.SpecimenType]].Value = m_SpecimenType;
            }

            // Appends the age group, computed from the trimmed age text, to the next free slot and
            // advances the index so the hospital day slot follows it.
            if (s_calculateAgeGroupRows && s_labFieldsFieldNumber.AgeGroup > 0)
            {
                insertCommand.Parameters[tempFieldIndex].Value = CalculateAgeGroup(m_Age);
                tempFieldIndex += 1;
            }

            // The hospital day slot receives the GLASS infection origin, derived from the captured
            // admission date, specimen date and ward type plus any supplied infection origin.
            if (s_calculateHospitalDayRows && s_labFieldsFieldNumber.HospitalDay > 0)
            {
                string tempInfectionOrigin = string.Empty;
                // The record's infection origin is read only when the PAHO infection origin field
                // is found. Otherwise an empty string is passed.
                if (s_labFieldsFieldNumber.PAHO_InfectionOrigin > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.PAHO_InfectionOrigin].FieldFoundInFile)
                {
                    tempInfectionOrigin = DatabaseHelper.NullSafeString(recordValues[CommonFields.Location.InfectionOrigin]);
                }

                string GLASSInfectionOrigin = CalculateGLASSInfectionOrigin(m_DateOfAdmission, m_DateOfSpecimenCollection, m_WardType, tempInfectionOrigin);
                // This is the last appended slot, so the index is not advanced.
                insertCommand.Parameters[tempFieldIndex].Value = GLASSInfectionOrigin;
            }

            // Both string checks pass only for an empty or null ID. Because the ID was trimmed in
            // the loop, a whitespace-only ID arrives here as empty and triggers generation.
            if (s_labFieldsFieldNumber.PatientNumber > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.PatientNumber].FieldFoundInFile && string.IsNullOrEmpty(m_PatientID) && string.IsNullOrWhiteSpace(m_PatientID))
            {
                // For country code "SWE", a non-empty specimen number is used as the patient ID.
                // Every other case generates an ID from the names.
                if ((Globals.Laboratory.CountryCode == "SWE" && !string.IsNullOrWhiteSpace(m_VAI_SpecimenRecord)))
                {
                    m_PatientID = m_VAI_SpecimenRecord;
                }
                else
                {
                    // The generated ID is limited to the patient number field's dbLength.
                    m_PatientID = modDatabaseTools.GeneratePatientIDFromName(m_FirstName, m_LastName, m_FullName, m1_AnalysisLabDataFields[s_labFieldsFieldNumber.PatientNumber].dbLength);
                }

                // The hashing loop below reads values from the parameters, so the generated ID
                // written here is what gets hashed.
                insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.PatientID]].Value = m_PatientID;
            }

            if (Globals.s_analysisOptions.EncryptPatientInfo)
            {
                // Only fields both found in the file and listed as encrypted are hashed. Intersect
                // also removes duplicate names in the setting.
                foreach (string @dbFieldName in databaseFieldPositions.Keys.Intersect(Globals.Laboratory.EncryptionSettings.EncryptedFields))
                {
                    // Reads the value already in the parameter, so any truncation, organism code
                    // canonicalization, specimen type override or generated ID is what gets
                    // hashed. Empty values are left as they are.
                    var tempValue = DatabaseHelper.NullSafeString(insertCommand.Parameters[databaseFieldPositions[@dbFieldName]].Value);
                    if (!string.IsNullOrEmpty(tempValue))
                    {
                        // The hash length is the smaller of the field's dbLength, looked up by
                        // system position, and the configured length. m_IntVal still holds the
                        // numeric specimen type value, which is 0 when that field was absent or
                        // unparsable. The key string joins the secret word, laboratory code and
                        // country code.
                        string tempHashedValue = modDatabaseTools.HashString(tempValue, Math.Min(m1_AnalysisLabDataFields[systemFieldPositions[@dbFieldName]].dbLength, Globals.Laboratory.EncryptionSettings.EncryptedFieldLength), m_IntVal, Globals.Laboratory.EncryptionSettings.SecretWord + Globals.Laboratory.LaboratoryCode + Globals.Laboratory.CountryCode, Globals.Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue, Globals.Laboratory.EncryptionSettings.HexadecimalProtectedValue);
                        insertCommand.Parameters[databaseFieldPositions[@dbFieldName]].Value = tempHashedValue;
                    }
                }

                // Deletion runs after hashing, so a field listed as both encrypted and deleted
                // ends up NULL.
                foreach (string @dbFieldName in databaseFieldPositions.Keys.Intersect(Globals.Laboratory.EncryptionSettings.DeletedFields))
                {
                    insertCommand.Parameters[databaseFieldPositions[@dbFieldName]].Value = DBNull.Value;
                }

                // Date of birth protection runs only when that field is found. It uses
                // m_DateOfBirth, which already carries the date shift.
                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.DateOfBirth].FieldFoundInFile)
                {
                    switch (Globals.Laboratory.CountryCode ?? "")
                    {
                        // For country code "FIN", the date of birth parameter is left as written
                        // in the loop.
                        case "FIN":
                            {
                                break;
                            }
                        // Fully protected
                        default:
                            {
                                // A missing date of birth is already NULL, so there is nothing to
                                // protect.
                                if (m_DateOfBirth != DateTime.MinValue)
                                {
                                    // An option matching none of the cases leaves the shifted date
                                    // of birth written in the loop.
                                    switch (Globals.Laboratory.EncryptionSettings.DateOfBirthProtection ?? "")
                                    {
                                        case var case26 when case26 == (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""):
                                            {
                                                insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.DateOfBirth]].Value = DBNull.Value;
                                                break;
                                            }

                                        case var case27 when case27 == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""):
                                            {
                                                // For example, a birth date on day 23 of month 4 is
                                                // stored as day 1 of month 4 in the same year.
                                                insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.DateOfBirth]].Value = new DateTime(m_DateOfBirth.Year, m_DateOfBirth.Month, 1);
                                                break;
                                            }

                                        case var case28 when case28 == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""):
                                            {
                                                insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.DateOfBirth]].Value = new DateTime(m_DateOfBirth.Year, 1, 1);
                                                break;
                                            }

                                        case var case29 when case29 == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? "") || case29 == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthCaptura ?? ""):
                                            {
                                                DateTime refDate;
                                                // The reference date is the specimen collection date
                                                // when present, else the data entry date, else
                                                // MinValue. Both candidates are post-protection
                                                // values, so deleted dates fall through.
                                                if (m_DateOfSpecimenCollection == DateTime.MinValue && m_DateOfEntry == DateTime.MinValue)
                                                {
                                                    refDate = DateTime.MinValue;
                                                }
                                                else if (m_DateOfSpecimenCollection != DateTime.MinValue)
                                                {
                                                    refDate = m_DateOfSpecimenCollection;
                                                }
                                                else
                                                {
                                                    refDate = m_DateOfEntry;
                                                }

                                                DateTime tempDate;
                                                // HIPAA and Captura share the reference date logic
                                                // and differ only in which DateTimeExtensions
                                                // conversion is applied.
                                                if ((Globals.Laboratory.EncryptionSettings.DateOfBirthProtection ?? "") == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? ""))
                                                {
                                                    tempDate = m_DateOfBirth.ToHipaaDate(refDate);
                                                }
                                                else
                                                {
                                                    tempDate = m_DateOfBirth.ToCapturaDate(refDate);
                                                }

                                                // A MinValue result from the conversion is stored as
                                                // NULL.
                                                if (tempDate == DateTime.MinValue)
                                                {
                                                    insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.DateOfBirth]].Value = DBNull.Value;
                                                }
                                                else
                                                {
                                                    insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.DateOfBirth]].Value = tempDate;
                                                }

                                                break;
                                            }
                                    }
                                }

                                break;
                            }
                        // DOB != DateTime.MinValue
                    }
                } // End DOB

                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Age].FieldFoundInFile)
                {
                    // Delete clears the age and NoChange leaves the loop's value. Every other
                    // option needs the age to parse as an integer. These writes come after
                    // hashing, so they replace any hashed age.
                    switch (Globals.Laboratory.EncryptionSettings.AgeProtection ?? "")
                    {
                        case var case30 when case30 == (DataProtectionConfiguration.AgeProtectionOptions.Delete ?? ""):
                            {
                                insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.Age]].Value = DBNull.Value;
                                break;
                            }

                        case var case31 when case31 == (DataProtectionConfiguration.AgeProtectionOptions.NoChange ?? ""):
                            {
                                break;
                            }

                        default:
                            {
                                // This parse overwrites m_IntVal, but only after hashing has used
                                // it.
                                if (int.TryParse(m_Age, out m_IntVal))
                                {
                                    switch (Globals.Laboratory.EncryptionSettings.AgeProtection ?? "")
                                    {
                                        case var case33 when case33 == (DataProtectionConfiguration.AgeProtectionOptions.AgeInYears ?? ""):
                                            {
                                                // AgeInYears writes the trimmed age text back
                                                // unchanged.
                                                insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.Age]].Value = m_Age;
                                                break;
                                            }

                                        case var case34 when case34 == (DataProtectionConfiguration.AgeProtectionOptions.AgeHipaa ?? ""):
                                            {
                                                // Ages above the HIPAA maximum are written as that
                                                // maximum, as text. Smaller ages keep their trimmed
                                                // text.
                                                if (m_IntVal > DateTimeExtensions.MaxHipaaAge)
                                                {
                                                    insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.Age]].Value = DateTimeExtensions.MaxHipaaAge.ToString();
                                                }
                                                else
                                                {
                                                    insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.Age]].Value = m_Age;
                                                }

                                                break;
                                            }

                                        case var case35 when case35 == (DataProtectionConfiguration.AgeProtectionOptions.AgeCaptura ?? ""):
                                            {
                                                // The same capping as the HIPAA branch, using the
                                                // Captura maximum.
                                                if (m_IntVal > DateTimeExtensions.MaxCapturaAge)
                                                {
                                                    insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.Age]].Value = DateTimeExtensions.MaxCapturaAge.ToString();
                                                }
                                                else
                                                {
                                                    insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.Age]].Value = m_Age;
                                                }

                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    // Under any of these options, an age that doesn't parse as an
                                    // integer, including an empty one, is stored as "0".
                                    insertCommand.Parameters[databaseFieldPositions[CommonFields.Origin.Age]].Value = 0.ToString();
                                }

                                break;
                            }
                    }
                } // Age
            }

            // Runs once per record, after every slot has been assigned and protected.
            insertCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Reports progress to ReportProgress subscribers. The null-conditional call makes this a
        /// no-op when nobody is subscribed.
        /// </summary>
        private static void PrintAnalysisRunningTotals(bool analyzingData, long recordCount, string progressMessage = "")
        {
            string reportMessage;
            // When not analyzing, the current file name is reported and progressMessage is
            // ignored. When analyzing, the caller's message is reported, which defaults to empty.
            if (!analyzingData)
            {
                reportMessage = s_currentAnalysisFilename.FileName;
            }
            else
            {
                reportMessage = progressMessage;
            }

            ReportProgress?.Invoke(analyzingData, reportMessage, recordCount);
        }
    }
}
