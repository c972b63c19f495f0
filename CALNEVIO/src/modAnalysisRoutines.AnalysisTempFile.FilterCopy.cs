/*
 * Filters laboratory records during an analysis pass and writes each accepted record into a
 * temporary SQLite table through a prepared insert command. IncludeRecordInAnalysis updates shared
 * static counters, then applies the text and date criteria and, unless organisms are grouped, the
 * antibiotic criteria, and returns whether the row passes. AddRecordToAnalysisTempFile walks the
 * lab field list in order and reads the reader column at each running position for fields found in
 * the file. It cleans text and dates, maps specimen and organism codes, and stores the result in
 * the insert parameter at the same position. It then fills calculated columns placed after those
 * fields, derives a missing patient ID, applies the data-protection settings when patient info is
 * encrypted, and executes the insert.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Linq;
using TorroTec;
using static CALNEVIO.Globals;
using System.Collections.Concurrent;


namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Decides whether the current reader row belongs in the analysis. The result starts out
        /// true, and each criteria check can change it through the ref flag. The per-file counters
        /// come in by ref and are bumped together with the global static counters.
        /// implicatedAntibiotics and recordValues go straight through to the criteria checks.
        /// </summary>
        private static bool IncludeRecordInAnalysis(ref long thisFileCountTot, ref long thisFileCountOrg, bool[] implicatedAntibiotics, IDataReader reader, Dictionary<string, object> recordValues)
        {
            // Starts out included, so with no usable criteria every record passes.
            bool includeRecordInAnalysis = true;

            // increment the two counters
            s_iterationCountTotal += 1L;
            // The global and per-file counters go up before any filtering, so they count every row
            // read, whether it passes or not.
            thisFileCountTot += 1;
            s_iterationCountOrg += 1L;
            thisFileCountOrg += 1;

            // Check text and date criteria:
            if (Globals.s_criteria.Count() > 1)
            {
                // Runs only when s_criteria has more than one entry; with one or none this stage
                // is skipped and the record stays included. Analysis.OrCriteria is passed in, so
                // the check knows whether criteria combine with AND or OR.
                CheckTextAndDateCriteriaAgainstReader("DATA ANALYSIS", false, Globals.s_criteria,
                    Analysis.OrCriteria, m1_AnalysisLabDataFields, m1_AnalysisLabDataFieldsOtherInfo, reader,
                    recordValues, ref includeRecordInAnalysis, s_ageStartValue, s_ageEndValue);
            }

            // antibiotic criteria:
            if (!s_groupOrganisms && (Globals.s_drugCriteria.Count() > 1))
            {
                // The antibiotic stage runs only when organisms are not grouped and s_drugCriteria
                // has more than one entry. Under AND, a record that already failed the text/date
                // stage cannot pass, so the drug check runs only while it is still included. Under
                // OR, a record that already passed needs nothing more, so the drug check runs only
                // when it was rejected and may still qualify.
                if (Analysis.OrCriteria == false)
                {
                    // If it is not OR we need the test below to pass in order to call this:
                    if (includeRecordInAnalysis)
                    {
                        // The label lives in a local because CheckAntibioticCriteria takes it by
                        // ref.
                        string sub = "DATA ANALYSIS";
                        // here we check only against antibiotic criteria, as a substitute for a text criteria: no frequency/resistance lists
                        CheckAntibioticCriteria(ref sub, ref s_analysisLabDrugs,
                            ref Globals.s_analysisCurrentLabDrugs, ref Globals.s_drugCriteria,
                            ref Analysis.OrCriteria, ref includeRecordInAnalysis, false,
                            ref implicatedAntibiotics, reader, recordValues);
                    }
                }
                else if (!includeRecordInAnalysis)
                {
                    // may be OR criteria in which we have tentatively approved already:
                    string sub = "DATA ANALYSIS";
                    // OR branch: this call can set includeRecordInAnalysis back to true through
                    // the ref argument.
                    CheckAntibioticCriteria(ref sub, ref s_analysisLabDrugs,
                        ref Globals.s_analysisCurrentLabDrugs, ref Globals.s_drugCriteria,
                        ref Analysis.OrCriteria, ref includeRecordInAnalysis, false,
                        ref implicatedAntibiotics, reader, recordValues);
                }
            }

            // Only records that pass add to the selection counters. The per-file array is indexed
            // by m1_AnalysisFileNumber, so it must already point at the current file.
            if (includeRecordInAnalysis)
            {
                // for progress bar:
                s_iterationCountOrgSelection++;
                // for logging organism counts typed in database tables:
                s_thisFileCountOrgSelection[m1_AnalysisFileNumber]++;
            }

            // The caller gets the final flag after all counters for this row are updated.
            return includeRecordInAnalysis;
        }

        /// <summary>
        /// Fills every parameter of insertCommand for one reader row and executes it once. Reader
        /// columns and command parameters are matched by position: the n-th field marked
        /// FieldFoundInFile uses reader column n and parameter n. The calculated age-group and
        /// infection-origin values take the slots after the last found field. Parameters not
        /// assigned in a call keep whatever value the command held before.
        /// </summary>
        private static void AddRecordToAnalysisTempFile(IDataReader reader, System.Data.SQLite.SQLiteCommand insertCommand)
        {
            // These locals collect values during the field loop for the calculated fields and
            // protection steps that follow it. A default DateTime stands for a date that was not
            // seen or was removed.
            string formattedPatientID = string.Empty;
            string nameLast = string.Empty;
            string nameFirst = string.Empty;
            string nameCombined = string.Empty;
            string specimenNumber = string.Empty;
            // Becomes true only when a valid numeric specimen code maps to a specimen entry. The
            // SpecimenType parameter is then overwritten after the loop with specNumStringVersion.
            bool specimenTypeSet = false;
            string specNumStringVersion = string.Empty;
            // Keeps the parsed number even when the range check fails, and stays 0 when parsing
            // fails or the field is absent. It is later passed to HashString.
            int specimenTypeNumericalCode = 0;
            string wardCode = string.Empty;
            DateTime specimenCollectionDate = default(DateTime);
            DateTime dateOfAdmission = default(DateTime);
            DateTime dateOfBirth = default(DateTime);
            DateTime dateOfDataEntry = default(DateTime);
            string age = string.Empty;

            // The first map gives a field's reader and parameter position. The second gives its
            // index in m1_AnalysisLabDataFields, so that dbLength can be found when hashing. Add
            // throws if two found fields share a dbName.
            Dictionary<string, int> lookUpPositionByFieldName = new Dictionary<string, int>();
            Dictionary<string, int> lookUpIndexInTempTableByFieldName = new Dictionary<string, int>();

            // Advances only for fields found in the file, so it tracks column position, not field
            // index. For example, if fields 1 and 3 are found and field 2 is not, field 1 uses
            // position 0 and field 3 uses position 1.
            int readerIndex = 0;
            // Field indices run from 1 to the upper bound inclusive; index 0 is never read.
            for (int databaseRecordIndex = 1, loopTo = Microsoft.VisualBasic.Information.UBound(m1_AnalysisLabDataFields, 1); databaseRecordIndex <= loopTo; databaseRecordIndex++)
            {
                if (m1_AnalysisLabDataFieldsOtherInfo[databaseRecordIndex].FieldFoundInFile)
                {
                    lookUpPositionByFieldName.Add(m1_AnalysisLabDataFields[databaseRecordIndex].dbName, readerIndex);
                    lookUpIndexInTempTableByFieldName.Add(m1_AnalysisLabDataFields[databaseRecordIndex].dbName, databaseRecordIndex);
                    // A null dbType is compared as an empty string. Fields whose type is not Text,
                    // Antibiotic or Date still advance readerIndex but get no parameter value
                    // assigned here.
                    switch (m1_AnalysisLabDataFields[databaseRecordIndex].dbType ?? "")
                    {
                        case var @case when @case == (FieldTypes.Text ?? "") || @case == (FieldTypes.Antibiotic ?? ""):
                            {
                                string formattedTextValue = DatabaseHelper.NullSafeString(reader[readerIndex]);
                                switch (m1_AnalysisLabDataFields[databaseRecordIndex].dbName ?? "")
                                {
                                    // The raw SpecimenType text is truncated and trimmed only if
                                    // no numeric specimen code has set the type yet. Fields are
                                    // processed in list order, so this depends on whether the
                                    // numeric field came earlier. Either way, a set type replaces
                                    // this value after the loop.
                                    case var case1 when case1 == (CommonFields.Specimen.SpecimenType ?? ""):
                                        {
                                            if (!specimenTypeSet)
                                            {
                                                // we allow the same number of characters as the laboratory.db
                                                // file has for this field.
                                                if (formattedTextValue.Length > m1_AnalysisLabDataFields[databaseRecordIndex].dbLength)
                                                {
                                                    formattedTextValue = formattedTextValue.Substring(0, m1_AnalysisLabDataFields[databaseRecordIndex].dbLength);
                                                }

                                                formattedTextValue = formattedTextValue.Trim();
                                            }

                                            break;
                                        }

                                    default:
                                        {
                                            // we allow the same number of characters as the laboratory.db
                                            // file has for this field.
                                            if (formattedTextValue.Length > m1_AnalysisLabDataFields[databaseRecordIndex].dbLength)
                                            {
                                                formattedTextValue = formattedTextValue.Substring(0, m1_AnalysisLabDataFields[databaseRecordIndex].dbLength);
                                            }

                                            formattedTextValue = formattedTextValue.Trim();

                                            // Besides being written to the table, these cleaned
                                            // values are copied to locals for the patient-ID,
                                            // infection-origin and age steps after the loop.
                                            switch (m1_AnalysisLabDataFields[databaseRecordIndex].dbName ?? "")
                                            {
                                                case var case2 when case2 == (CommonFields.Origin.FirstName ?? ""):
                                                    {
                                                        nameFirst = formattedTextValue;
                                                        break;
                                                    }
                                                case var case3 when case3 == (CommonFields.Origin.LastName ?? ""):
                                                    {
                                                        nameLast = formattedTextValue;
                                                        break;
                                                    }
                                                case var case4 when case4 == (CommonFields.Origin.FullName ?? ""):
                                                    {
                                                        nameCombined = formattedTextValue;
                                                        break;
                                                    }
                                                case var case5 when case5 == (CommonFields.Origin.PatientID ?? ""):
                                                    {
                                                        formattedPatientID = formattedTextValue;
                                                        break;
                                                    }
                                                case var case6 when case6 == (CommonFields.Specimen.SpecimenNumber ?? ""):
                                                    {
                                                        specimenNumber = formattedTextValue;
                                                        break;
                                                    }
                                                case var case7 when case7 == (CommonFields.Location.WardType ?? ""):
                                                    {
                                                        wardCode = formattedTextValue;
                                                        break;
                                                    }
                                                case var case8 when case8 == (CommonFields.Origin.Age ?? ""):
                                                    {
                                                        age = formattedTextValue;
                                                        break;
                                                    }

                                                default:
                                                    {
                                                        // The hidden numeric specimen field must parse to a
                                                        // number from 1 up to the upper bound of
                                                        // s_specimenTypeNumberListPositions. Code 90 matches
                                                        // a case that does nothing, so it sets no type. Code
                                                        // 20 reads the specimen entry at list position 18
                                                        // rather than 20, and every other valid code reads
                                                        // its own position. For example, "20" yields
                                                        // s_specimens[s_specimenTypeNumberListPositions[18]].SpecimenCode,
                                                        // trimmed. The numeric text itself is still written
                                                        // to its own parameter below.
                                                        if ((m1_AnalysisLabDataFields[databaseRecordIndex].dbName ?? "") == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""))
                                                        {
                                                            if (int.TryParse(formattedTextValue, out specimenTypeNumericalCode) && specimenTypeNumericalCode > 0 && specimenTypeNumericalCode <= Microsoft.VisualBasic.Information.UBound(s_specimenTypeNumberListPositions, 1))
                                                            {
                                                                switch (specimenTypeNumericalCode)
                                                                {
                                                                    case 90:           // do not ever use these invalid specimen codes:
                                                                    {
                                                                        break;
                                                                    }
                                                                    case 20                       // Blood (aerobic bottle)
                                                                           :
                                                                        {
                                                                            specimenTypeSet = true;
                                                                            specNumStringVersion = DatabaseHelper.NullSafeString(Globals.s_specimens[s_specimenTypeNumberListPositions[18]].SpecimenCode).Trim();
                                                                            break;
                                                                        }

                                                                    default:
                                                                        {
                                                                            specimenTypeSet = true;
                                                                            specNumStringVersion = DatabaseHelper.NullSafeString(Globals.s_specimens[s_specimenTypeNumberListPositions[specimenTypeNumericalCode]].SpecimenCode).Trim();
                                                                            break;
                                                                        }
                                                                }
                                                            }
                                                        }
                                                        // _SPECTYPE_NUM has calculated values stored (rather than from reader) above:
                                                        // and we need it irrelevant of whether _SPECTYPE is written into the temp file or not, since it is a calculated (real) value. If _SPECTYPE is not written we cannot recalculate the number
                                                        else if ((m1_AnalysisLabDataFields[databaseRecordIndex].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                                        {
                                                            // The organism code is looked up in
                                                            // s_allOrganismsTable. When a match returns a
                                                            // different code, the stored value becomes the
                                                            // table's code; an unmatched code is kept as read,
                                                            // truncated and trimmed.
                                                            Organism organism = default(Organism);
                                                            organism.Initialize();
                                                            organism.Code = formattedTextValue;
                                                            if (CodeLookup.MatchOrganism(ref organism, Globals.s_allOrganismsTable))
                                                            {
                                                                if ((formattedTextValue ?? "") != (organism.Code ?? ""))
                                                                {
                                                                    formattedTextValue = organism.Code;
                                                                }
                                                            }
                                                        }

                                                        break;
                                                    }
                                            }

                                            break;
                                        }
                                }

                                // The age-group field gets nothing from the reader here, because
                                // its value is calculated after the loop. Empty text is stored as
                                // NULL rather than as an empty string.
                                if (databaseRecordIndex != s_labFieldsFieldNumber.AgeGroup)
                                {
                                    if (string.IsNullOrEmpty(formattedTextValue))
                                    {
                                        insertCommand.Parameters[readerIndex].Value = DBNull.Value;
                                    }
                                    else
                                    {
                                        insertCommand.Parameters[readerIndex].Value = formattedTextValue;
                                    }
                                }

                                break;
                            }

                        case var case1 when case1 == (FieldTypes.Date_ ?? ""):
                            {
                                // DateTime.MinValue is treated as no date throughout this branch.
                                DateTime value = reader[readerIndex].NullSafeDate();
                                if (Globals.s_analysisOptions.EncryptPatientInfo)
                                {
                                    // The shift applies to every date field, including date of
                                    // birth, before any other protection option.
                                    value = value.ApplyDateShift(Laboratory.EncryptionSettings.AddOrSubtractDays, Laboratory.EncryptionSettings.AddDays, Laboratory.EncryptionSettings.ShiftDays);
                                }

                                if (value == DateTime.MinValue)
                                {
                                    insertCommand.Parameters[readerIndex].Value = DBNull.Value;
                                }
                                else
                                {
                                    if (Globals.s_analysisOptions.EncryptPatientInfo)
                                    {
                                        // Date of birth is excluded here because its own
                                        // protection option is applied after the loop. For other
                                        // dates, Delete turns the value into MinValue, which is
                                        // then stored as NULL. MonthAndYear moves it to day 1 of
                                        // the same month (day 17 of month 3 becomes day 1 of month
                                        // 3), and YearOnly moves it to the 1st of January. An
                                        // unrecognised option leaves the shifted date unchanged.
                                        if ((m1_AnalysisLabDataFields[databaseRecordIndex].dbName ?? "") != (CommonFields.Origin.DateOfBirth ?? ""))
                                        {
                                            // apply shift to all dates except date of birth:
                                            switch (Laboratory.EncryptionSettings.OtherDateProtection ?? "")
                                            {
                                                case var case9 when case9 == (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""):
                                                    {
                                                        value = DateTime.MinValue;
                                                        break;
                                                    }
                                                case var case10 when case10 == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""):
                                                    {
                                                        value = new DateTime(value.Year, value.Month, 1);
                                                        break;
                                                    }
                                                case var case11 when case11 == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""):
                                                    {
                                                        value = new DateTime(value.Year, 1, 1);
                                                        break;
                                                    }
                                            }
                                        }
                                    }

                                    if (value == DateTime.MinValue)
                                    {
                                        insertCommand.Parameters[readerIndex].Value = DBNull.Value;
                                    }
                                    else
                                    {
                                        insertCommand.Parameters[readerIndex].Value = value;
                                    }

                                    // Store the values for later calculations & processing:
                                    switch (m1_AnalysisLabDataFields[databaseRecordIndex].dbName ?? "")
                                    {
                                        case var case12 when case12 == (CommonFields.Specimen.SpecimenDate ?? ""):
                                            {
                                                specimenCollectionDate = value;
                                                break;
                                            }
                                        case var case13 when case13 == (CommonFields.Location.DateOfAdmission ?? ""):
                                            {
                                                dateOfAdmission = value;
                                                break;
                                            }
                                        case var case14 when case14 == (CommonFields.Origin.DateOfBirth ?? ""):
                                            {
                                                dateOfBirth = value;
                                                break;
                                            }

                                        case var case15 when case15 == (CommonFields.Hidden.DateOfDataEntry ?? ""):
                                            {
                                                dateOfDataEntry = value;
                                                break;
                                            }
                                    }
                                }

                                break;
                            }
                    }

                    readerIndex++;
                }
            }

            // these are calculated fields, added after cleaning reader-imported values
            if (specimenTypeSet && s_labFieldsFieldNumber.SpecimenType > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenType].FieldFoundInFile)
            {
                // Replaces whatever SpecimenType text was read with the code derived from the
                // numeric specimen type.
                insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Specimen.SpecimenType]].Value = specNumStringVersion;
            }

            if (s_calculateAgeGroupRows && s_labFieldsFieldNumber.AgeGroup > 0)
            {
                // The age group is written to the slot just after the last found field.
                // readerIndex then advances so that infection origin takes the next slot. With 12
                // found fields, age group uses parameter 12 and infection origin uses 13, or 12
                // when no age group is calculated.
                insertCommand.Parameters[readerIndex].Value = CalculateAgeGroup(age);
                readerIndex++;
            }

            if (s_calculateHospitalDayRows && s_labFieldsFieldNumber.HospitalDay > 0)
            {
                string infectionOrigin = string.Empty;
                if (s_labFieldsFieldNumber.PAHO_InfectionOrigin > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.PAHO_InfectionOrigin].FieldFoundInFile)
                {
                    // The infection origin is read by column name rather than by position, and
                    // only when the PAHO infection-origin field was found in the file.
                    infectionOrigin = reader[CommonFields.Location.InfectionOrigin].NullSafeString();
                }

                // The calculation receives the post-protection admission and specimen dates, so
                // coarsened or deleted dates change its inputs.
                string infectionOriginGLASS = CalculateGLASSInfectionOrigin(dateOfAdmission, specimenCollectionDate, wardCode, infectionOrigin);
                insertCommand.Parameters[readerIndex].Value = infectionOriginGLASS;
            }

            // A patient ID is derived only when the patient-number field is present and the value
            // read was blank. Blank values were already stored as NULL in the loop.
            if (s_labFieldsFieldNumber.PatientNumber > 0 && m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.PatientNumber].FieldFoundInFile && string.IsNullOrWhiteSpace(formattedPatientID))
            {
                if (Laboratory.CountryCode == "SWE" && !string.IsNullOrWhiteSpace(specimenNumber))
                {
                    // v2023: for Swedish labs (at least), the specimen number should be used in place of patient ID.
                    // Swedish labs cannot quickly harmonize different IDs between labs,
                    // so different laboratories dealing with the same person need to have different local
                    // numbering system to make it unique, as well  they want to be able to track it down to
                    // the sample.
                    // so for Swedisl labs, specimen number will be used for de-identification:
                    formattedPatientID = specimenNumber;
                }
                else
                {
                    // The generated ID is limited to the patient-number field's dbLength.
                    formattedPatientID = modDatabaseTools.GeneratePatientIDFromName(nameFirst, nameLast, nameCombined,
                        m1_AnalysisLabDataFields[s_labFieldsFieldNumber.PatientNumber].dbLength);
                }

                // If nothing could be derived, the parameter keeps the NULL written during the
                // loop.
                if (!string.IsNullOrEmpty(formattedPatientID))
                {
                    insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.PatientID]].Value = formattedPatientID;
                }
            }

            // Protection runs after every value, including a derived patient ID, has been placed
            // in the parameters, so hashing covers derived values too. The order is hashing, then
            // deletion, then date-of-birth options, then age options.
            if (Globals.s_analysisOptions.EncryptPatientInfo)
            {
                // Intersect limits hashing to encrypted fields that are actually in the insert.
                // The hash length is the smaller of the field's dbLength and EncryptedFieldLength,
                // so a field of 20 with a setting of 12 is hashed to 12. The key text joins the
                // secret word with the laboratory and country codes, and the numeric specimen code
                // is passed as well.
                foreach (string key in lookUpPositionByFieldName.Keys.Intersect(Laboratory.EncryptionSettings.EncryptedFields))
                {
                    // Hashes the cleaned, truncated value already in the parameter, not the raw
                    // reader value. Empty values are skipped.
                    string currentValue = insertCommand.Parameters[lookUpPositionByFieldName[key]].Value.NullSafeString();
                    if (!string.IsNullOrEmpty(currentValue))
                    {
                        insertCommand.Parameters[lookUpPositionByFieldName[key]].Value = modDatabaseTools.HashString(currentValue,
                            Math.Min(m1_AnalysisLabDataFields[lookUpIndexInTempTableByFieldName[key]].dbLength,
                            Laboratory.EncryptionSettings.EncryptedFieldLength), specimenTypeNumericalCode,
                            Laboratory.EncryptionSettings.SecretWord + Laboratory.LaboratoryCode + Laboratory.CountryCode,
                            Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue, Laboratory.EncryptionSettings.HexadecimalProtectedValue);
                    }
                }

                // Deletion runs after hashing, so a field in both lists ends up NULL.
                foreach (string key in lookUpPositionByFieldName.Keys.Intersect(Laboratory.EncryptionSettings.DeletedFields))
                {
                    insertCommand.Parameters[lookUpPositionByFieldName[key]].Value = DBNull.Value;
                }

                // remaining date-related field treatments:

                // Date of birth protection:
                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.DateOfBirth].FieldFoundInFile && dateOfBirth != default(DateTime))
                {
                    // Date of birth was already shifted in the loop, which exempted it only from the
                    // other-date options. It is shifted once.
                    switch (Laboratory.EncryptionSettings.DateOfBirthProtection ?? "")
                    {
                        // dateOfBirth holds the shifted date from the loop, which was spared only
                        // the other-date options. Delete stores NULL, and MonthAndYear and
                        // YearOnly coarsen the date as for other dates. An unrecognised option
                        // leaves the shifted value written in the loop.
                        case var case16 when case16 == (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""):
                            {
                                insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.DateOfBirth]].Value = DBNull.Value;
                                break;
                            }
                        case var case17 when case17 == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""):
                            {
                                insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.DateOfBirth]].Value = new DateTime(dateOfBirth.Year, dateOfBirth.Month, 1);
                                break;
                            }
                        case var case18 when case18 == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""):
                            {
                                insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.DateOfBirth]].Value = new DateTime(dateOfBirth.Year, 1, 1);
                                break;
                            }
                        // Captura and HIPAA:
                        case var case19 when case19 == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? "") || case19 == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthCaptura ?? ""):
                            {
                                // if both dates are wrong we cannot calculate any age at all:
                                DateTime specimenDateOrDataEntryDate;
                                // The reference date for the age-based birth-date options prefers
                                // the specimen date, falls back to the data-entry date, and is
                                // default when both are missing.
                                if (specimenCollectionDate == default(DateTime) && dateOfDataEntry == default(DateTime))
                                {
                                    specimenDateOrDataEntryDate = default(DateTime);
                                }
                                else if (specimenCollectionDate != default(DateTime))
                                {
                                    specimenDateOrDataEntryDate = specimenCollectionDate;
                                }
                                else
                                {
                                    specimenDateOrDataEntryDate = dateOfDataEntry;
                                }

                                DateTime dateOfBirthCalculated;
                                if ((Laboratory.EncryptionSettings.DateOfBirthProtection ?? "") == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? ""))
                                {
                                    // The HIPAA or Captura conversion gets the birth date and the
                                    // reference date. A default result is stored as NULL.
                                    dateOfBirthCalculated = dateOfBirth.ToHipaaDate(specimenDateOrDataEntryDate);
                                }
                                else
                                {
                                    dateOfBirthCalculated = dateOfBirth.ToCapturaDate(specimenDateOrDataEntryDate);
                                }

                                if (dateOfBirthCalculated == default(DateTime))
                                {
                                    insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.DateOfBirth]].Value = DBNull.Value;
                                }
                                else
                                {
                                    insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.DateOfBirth]].Value = dateOfBirthCalculated;
                                }

                                break;
                            }
                    }
                }

                // Age protection:
                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Age].FieldFoundInFile)
                {
                    // Uses the trimmed age text captured in the loop, not the current parameter
                    // value. Delete stores NULL, and NoChange keeps whatever the parameter already
                    // holds.
                    switch (Laboratory.EncryptionSettings.AgeProtection ?? "")
                    {
                        case var case20 when case20 == (DataProtectionConfiguration.AgeProtectionOptions.Delete ?? ""):
                            {
                                insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.Age]].Value = DBNull.Value;
                                break;
                            }
                        case var case21 when case21 == (DataProtectionConfiguration.AgeProtectionOptions.NoChange ?? ""):
                            {
                                // no processing needed
                                break;
                            }
                        default:
                            {
                                // else we need to try converting age to int. neither age months nor age days are captured below
                                if (int.TryParse(age, out int ageInt))
                                {
                                    switch (Laboratory.EncryptionSettings.AgeProtection ?? "")
                                    {
                                        // AgeInYears writes back the age text as read, once it has
                                        // parsed as an integer.
                                        case var case22 when case22 == (DataProtectionConfiguration.AgeProtectionOptions.AgeInYears ?? ""):
                                            {
                                                insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.Age]].Value = age;
                                                break;
                                            }
                                        case var case23 when case23 == (DataProtectionConfiguration.AgeProtectionOptions.AgeHipaa ?? ""):
                                            {
                                                // Ages above the HIPAA maximum are capped at it;
                                                // with a cap of N, an age of N + 5 is stored as N.
                                                // Ages at or below the cap are kept.
                                                if (ageInt > DateTimeExtensions.MaxHipaaAge)
                                                {
                                                    insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.Age]].Value = DateTimeExtensions.MaxHipaaAge.ToString();
                                                }
                                                else
                                                {
                                                    insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.Age]].Value = age;
                                                }

                                                break;
                                            }
                                        case var case24 when case24 == (DataProtectionConfiguration.AgeProtectionOptions.AgeCaptura ?? ""):
                                            {
                                                // Same capping rule as above, using the Captura
                                                // maximum.
                                                if (ageInt > DateTimeExtensions.MaxCapturaAge)
                                                {
                                                    insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.Age]].Value = DateTimeExtensions.MaxCapturaAge.ToString();
                                                }
                                                else
                                                {
                                                    insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.Age]].Value = age;
                                                }

                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    // should never arrive here, but maybe an empty table
                                    insertCommand.Parameters[lookUpPositionByFieldName[CommonFields.Origin.Age]].Value = 0.ToString();
                                }

                                break;
                            }
                    }
                }
            }

            // Runs the insert once for this record with the parameter values assembled above.
            insertCommand.ExecuteNonQuery();
        }
    }
}
