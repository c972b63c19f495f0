/*
 * Builds and runs one parameterised insert per source record, writing each lab field into the
 * insert command in the order the fields were found in the file. Text and antibiotic values are
 * cut to the field length and trimmed, and organism codes are replaced by their lookup match.
 * Dates are shifted and coarsened, and specimen codes are resolved from the numeric specimen type.
 * After that loop come the derived columns: specimen type override, age group, infection origin
 * and a generated patient number. When patient-info protection is on, hashing, deletion,
 * date-of-birth and age rules are applied last, because they read values the loop already
 * produced. Progress is reported to the parent form through the ReportProgress event.
 */
#region

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

#endregion

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        // Declare variables used across procedures.
        public static DataField[] m1_AnalysisLabDataFields;
        /// <summary>
        /// Runs parallel to m1_AnalysisLabDataFields, so the same index refers to the same field;
        /// FieldFoundInFile decides whether that field has a parameter in the insert command at
        /// all.
        /// </summary>
        public static DataFieldOtherInfo[] m1_AnalysisLabDataFieldsOtherInfo;
        /// <summary>
        /// Only read when progress is reported outside the analysis phase, so it must be set before
        /// PrintAnalysisRunningTotals is called with analyzingData false.
        /// </summary>
        static FileNameInfo s_currentAnalysisFilename;
        /// <summary>
        /// When true and an AGE GROUP position exists, one extra parameter is filled after all
        /// found fields.
        /// </summary>
        static bool s_calculateAgeGroupRows = false;
        /// <summary>
        /// When true and a HOSPITAL DAY position exists, one further parameter is filled after the
        /// age group parameter, if any.
        /// </summary>
        static bool s_calculateHospitalDayRows = false;

        /// <summary>
        /// Holds array positions of core fields within m1_AnalysisLabDataFields; a position of 0 or
        /// less is treated as "field not configured" by the checks below.
        /// </summary>
        static readonly CoreFieldPositions s_labFieldsFieldNumber = new CoreFieldPositions();

        /// <summary>
        /// Fills insertCommand's parameters from recordValues (keyed by dbName) and executes it
        /// once. Parameters must be laid out as: found fields in array order, then AGE GROUP if
        /// calculated, then HOSPITAL DAY if calculated, because positions are counted with i rather
        /// than looked up by name.
        /// </summary>
        static void AddRecordToAnalysisTempFile(Dictionary<string, object> recordValues, SQLiteCommand insertCommand)
        {
            // Extract values we need and save them into different variables        
            var patientNumber = string.Empty;
            // Name parts are kept only to build a patient number when the record has none.
            var lastName = string.Empty;
            var firstName = string.Empty;
            var fullName = string.Empty;
            var specimenNumber = string.Empty;
            var specimenCodePresent = false;
            var specimenCode = string.Empty;
            // Stays 0 unless SPECIMEN TYPE NUMERIC parses as an integer; it is later passed into
            // HashString, so it can affect protected values.
            var specimenNumeric = 0;
            var wardType = string.Empty;
            var age = string.Empty;

            // Used for the hospital day calculation
            var specimenDate = default(DateTime);
            // DateTime.MinValue means "missing" throughout; these keep that value unless a
            // non-empty date was read and survived protection.
            var dateOfAdmission = default(DateTime);
            var dateOfBirth = default(DateTime);
            var dateOfDataEntry = default(DateTime);

            // Create a lookup dict for the index of a field in the recordValues dictionary,
            // we need to do this because the core fields are in different order depending
            // on whether we have added the FULL_NAME field or not
            var recordFieldIndex = new Dictionary<string, int>();
            // Maps dbName to its position in m1_AnalysisLabDataFields, needed to read dbLength
            // when hashing; recordFieldIndex instead maps to the parameter position.
            var recordFieldIndex2 = new Dictionary<string, int>();
            // Counts only found fields, so it is the parameter position of the current field; for
            // example if fields 1 and 3 are found but 2 is not, field 3 writes parameter 1.
            var i = 0;
            // Starts at 1, so array element 0 is never processed.
            for (int s = 1, loopTo = Information.UBound(m1_AnalysisLabDataFields, 1); s <= loopTo; s++)
            {
                // Fields missing from the file get no parameter and do not advance i.
                if (m1_AnalysisLabDataFieldsOtherInfo[s].FieldFoundInFile)
                {
                    // Dictionary.Add throws if two found fields share a dbName, so dbNames must be
                    // unique among found fields.
                    recordFieldIndex.Add(m1_AnalysisLabDataFields[s].dbName, i);
                    recordFieldIndex2.Add(m1_AnalysisLabDataFields[s].dbName, s);
                    // Field types other than text, antibiotic and date are not written here, but
                    // they still consume a parameter position through i.
                    switch (m1_AnalysisLabDataFields[s].dbType ?? "")
                    {
                        case var @case when @case == (FieldTypes.Text ?? ""):
                        case var case1 when case1 == (FieldTypes.Antibiotic ?? ""):
                            {
                                // Null becomes an empty string, which is later stored as DBNull.
                                var fieldValue = DatabaseHelper.NullSafeString(recordValues[m1_AnalysisLabDataFields[s].dbName]); // Text fields can be null for ex. PATIENT NAME when its marked as removed

                                switch (m1_AnalysisLabDataFields[s].dbName ?? "")
                                {
                                    case var case2 when case2 == (CommonFields.Specimen.SpecimenType ?? ""):
                                        {
                                            // SPECIMEN TYPE must be processed before SPECIMEN TYPE NUMERIC which may overwrite it
                                            if (specimenCodePresent == false)
                                            {
                                                // Truncates before trimming, so a value with leading
                                                // spaces can lose real characters: "  ABCD" with
                                                // dbLength 4 becomes "  AB" and then "AB".
                                                if (fieldValue.Length > m1_AnalysisLabDataFields[s].dbLength)
                                                {
                                                    fieldValue = fieldValue.Substring(0, m1_AnalysisLabDataFields[s].dbLength);
                                                }

                                                // If SPECIMEN TYPE NUMERIC came earlier and already
                                                // resolved a code, the raw value is left untouched
                                                // here because the override after the loop replaces
                                                // it anyway.
                                                fieldValue = fieldValue.Trim();
                                            }

                                            break;
                                        }

                                    default:
                                        {
                                            // everything else just trim and put in the database 
                                            if (fieldValue.Length > m1_AnalysisLabDataFields[s].dbLength)
                                            {
                                                fieldValue = fieldValue.Substring(0, m1_AnalysisLabDataFields[s].dbLength);
                                            }

                                            fieldValue = fieldValue.Trim();

                                           // The SPECIMEN TYPE case above does not reach this
                                           // switch, so only these fields are copied to locals for
                                           // later steps.
                                           switch (m1_AnalysisLabDataFields[s].dbName ?? "")
                                            {
                                                case var case3 when case3 == (CommonFields.Origin.PatientID ?? ""):
                                                    {
                                                        patientNumber = fieldValue;
                                                        break;
                                                    }

                                                case var case4 when case4 == (CommonFields.Origin.FirstName ?? ""):
                                                    {
                                                        firstName = fieldValue;
                                                        break;
                                                    }

                                                case var case5 when case5 == (CommonFields.Origin.LastName ?? ""):
                                                    {
                                                        lastName = fieldValue;
                                                        break;
                                                    }

                                                case var case6 when case6 == (CommonFields.Origin.FullName ?? ""):
                                                    {
                                                        fullName = fieldValue;
                                                        break;
                                                    }

                                                case var case7 when case7 == (CommonFields.Specimen.SpecimenNumber ?? ""):
                                                    {
                                                        specimenNumber = fieldValue;
                                                        break;
                                                    }

                                                case var case8 when case8 == (CommonFields.Location.WardType ?? ""):
                                                    {
                                                        wardType = fieldValue;
                                                        break;
                                                    }

                                                case var case9 when case9 == (CommonFields.Origin.Age ?? ""):
                                                    {
                                                        age = fieldValue;
                                                        break;
                                                    }

                                                case var case10 when case10 == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
                                                    {

                                                        // SPECIMEN TYPE must be updated based on SPECIMEN TYPE NUMERIC if it is present
                                                        if (int.TryParse(fieldValue, out specimenNumeric) && specimenNumeric > 0 && specimenNumeric <= Information.UBound(Globals.s_specimenTypeNumberListPositions, 1))
                                                        {
                                                            // The range check above guarantees specimenNumeric
                                                            // indexes inside s_specimenTypeNumberListPositions.
                                                            switch (specimenNumeric)
                                                            {
                                                                // Setting no code here means the SPECIMEN TYPE value
                                                                // from the file is kept.
                                                                case object _ when specimenNumeric == 90: // Swab (nasopharyngeal) - SPECIMEN TYPE is left unchanged
                                                                    {
                                                                        break;
                                                                    }

                                                                // Code 20 reads list position 18 rather than
                                                                // position 20.
                                                                case object _ when specimenNumeric == 20: // CSF
                                                                    {
                                                                        // Resolving a code sets specimenCodePresent, which
                                                                        // makes the SPECIMEN TYPE parameter be overwritten
                                                                        // after the loop whatever order the two fields came
                                                                        // in.
                                                                        specimenCode = DatabaseHelper.NullSafeString(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode).Trim();
                                                                        specimenCodePresent = true;
                                                                        break;
                                                                    }

                                                                default:
                                                                    {
                                                                        // For every other in-range code the number itself is
                                                                        // the index into the position list; a failed parse
                                                                        // leaves specimenNumeric 0, while an out-of-range
                                                                        // number keeps its parsed value but sets no code.
                                                                        specimenCode = DatabaseHelper.NullSafeString(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[specimenNumeric]].SpecimenCode).Trim();
                                                                        specimenCodePresent = true;
                                                                        break;
                                                                    }
                                                            }
                                                        }

                                                        break;
                                                    }

                                                case var case11 when case11 == (CommonFields.Microbiology.Organism ?? ""):
                                                    {
                                                        // Search the organism code from the lookup, to be able to fix accented lower case Escherichía coli -> Escherichia coli
                                                        // In the previous CALNEVIO they were grouped together, however, in new CALNEVIO lower case accented letters appear before upper-case and therefore they wound up in a different group
                                                        var org = new Organism();
                                                        // A fresh Organism per value; MatchOrganism takes it
                                                        // by ref and on a match replaces Code with the
                                                        // lookup's form, which is then stored instead of the
                                                        // file's spelling.
                                                        org.Initialize();
                                                        org.Code = fieldValue;
                                                        if (CodeLookup.MatchOrganism(ref org, Globals.s_allOrganismsTable))
                                                        {
                                                            // Without a match the trimmed file value is stored
                                                            // unchanged.
                                                            if ((fieldValue ?? "") != (org.Code ?? ""))
                                                            {
                                                                fieldValue = org.Code;
                                                            }
                                                        }

                                                        break;
                                                    }
                                            }

                                            break;
                                        }
                                }

                                // The AGE GROUP position is not written from the file; its value
                                // comes from CalculateAgeGroup after the loop, though i still
                                // advances past it.
                                if (s != s_labFieldsFieldNumber.AgeGroup)
                                {
                                    if (string.IsNullOrEmpty(fieldValue))
                                    {
                                        ((dynamic)insertCommand.Parameters[i]).Value = DBNull.Value;
                                    }
                                    else
                                    {
                                        ((dynamic)insertCommand.Parameters[i]).Value = fieldValue;
                                    }
                                }

                                break;
                            }

                        case var case1 when case1 == (FieldTypes.Date_ ?? ""):
                            {
                                // Absent or unreadable dates are expected to come back as
                                // DateTime.MinValue, which the checks below treat as empty.
                                var fieldValue = DatabaseHelper.NullSafeDate(recordValues[m1_AnalysisLabDataFields[s].dbName]);

                                // Validate and shift dates
                                if (Globals.s_analysisOptions.EncryptPatientInfo)
                                {
                                    // The shift is applied before any coarsening, so month and
                                    // year rounding work on the shifted date.
                                    fieldValue = DateTimeExtensions.ApplyDateShift(fieldValue, Globals.Laboratory.EncryptionSettings.AddOrSubtractDays, Globals.Laboratory.EncryptionSettings.AddDays, Globals.Laboratory.EncryptionSettings.ShiftDays);
                                }

                                // A date that is empty after shifting is stored as DBNull and the
                                // date locals keep MinValue.
                                if (fieldValue == DateTime.MinValue)
                                {
                                    ((dynamic)insertCommand.Parameters[i]).Value = DBNull.Value;
                                }
                                else
                                {
                                    // DATE OF BIRTH is skipped here and handled after the loop
                                    // with its own setting, which may need the specimen date.
                                    if (Globals.s_analysisOptions.EncryptPatientInfo)
                                    {
                                        // Protect dates other than DATE OF BIRTH
                                        if ((m1_AnalysisLabDataFields[s].dbName ?? "") != (CommonFields.Origin.DateOfBirth ?? ""))
                                        {
                                            switch (Globals.Laboratory.EncryptionSettings.OtherDateProtection ?? "")
                                            {
                                                case var case12 when case12 == (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""):
                                                    {
                                                        // Delete turns the date into MinValue, so the check
                                                        // below stores DBNull and the local for this field
                                                        // also ends up MinValue.
                                                        fieldValue = DateTime.MinValue;
                                                        break;
                                                    }

                                                case var case13 when case13 == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""):
                                                    {
                                                        // Keeps year and month and sets the day to 1, for
                                                        // example day 19 of month 7 becomes day 1 of month
                                                        // 7.
                                                        fieldValue = new DateTime(fieldValue.Year, fieldValue.Month, 1);
                                                        break;
                                                    }

                                                case var case14 when case14 == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""):
                                                    {
                                                        fieldValue = new DateTime(fieldValue.Year, 1, 1);
                                                        break;
                                                    }
                                            }
                                        }
                                    }

                                    // Checked again because the Delete option above can empty a
                                    // date that was present.
                                    if (fieldValue == DateTime.MinValue)
                                    {
                                        ((dynamic)insertCommand.Parameters[i]).Value = DBNull.Value;
                                    }
                                    else
                                    {
                                        ((dynamic)insertCommand.Parameters[i]).Value = fieldValue;
                                    }

                                    // Locals receive the protected value, so later
                                    // infection-origin and year-of-birth steps see shifted and
                                    // possibly rounded or deleted dates.
                                    switch (m1_AnalysisLabDataFields[s].dbName ?? "")
                                    {
                                        case var case15 when case15 == (CommonFields.Specimen.SpecimenDate ?? ""):
                                            {
                                                specimenDate = fieldValue;
                                                break;
                                            }

                                        case var case16 when case16 == (CommonFields.Location.DateOfAdmission ?? ""):
                                            {
                                                dateOfAdmission = fieldValue;
                                                break;
                                            }

                                        case var case17 when case17 == (CommonFields.Origin.DateOfBirth ?? ""):
                                            {
                                                dateOfBirth = fieldValue;
                                                break;
                                            }

                                        case var case18 when case18 == (CommonFields.Hidden.DateOfDataEntry ?? ""):
                                            {
                                                dateOfDataEntry = fieldValue;
                                                break;
                                            }
                                    }
                                }

                                break;
                            }
                    }

                    // Advances only for found fields, keeping i equal to the next parameter
                    // position.
                    i += 1;
                }
            }

            // Special handling of fields added by this program: SPECIMEN TYPE if SPECIMEN TYPE NUMERIC is present - always overwrite other SPECIMEN TYPE values
            if (specimenCodePresent == true)
            {
                // A position of 0 means SPECIMEN TYPE is not configured, and recordFieldIndex
                // would have no entry for it.
                if (s_labFieldsFieldNumber.SpecimenType > 0)
                {
                    // Checked because recordFieldIndex only holds found fields and the lookup
                    // below would throw otherwise.
                    if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SpecimenType].FieldFoundInFile)
                    {
                        ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Specimen.SpecimenType]]).Value = specimenCode;
                    }
                }
            }

            // Special handling of fields added by this program: AGE GROUP - only if AGE group field is in the temp collection
            if (s_calculateAgeGroupRows == true && s_labFieldsFieldNumber.AgeGroup > 0)
            {
                ((dynamic)insertCommand.Parameters[i]).Value = CalculateAgeGroup(age);
                // Moves past the age group parameter so HOSPITAL DAY, if calculated, takes the
                // next position.
                i += 1;
            }

            // Special handling of fields added by this program: HOSPITAL DAY - only if hospital day field is in the temp collection and then
            // populate hospital day using date of specimen collection, if that's not present, use date of data entry into the database
            if (s_calculateHospitalDayRows == true && s_labFieldsFieldNumber.HospitalDay > 0)
            {
                // Stays empty when the infection-origin field is not found in the file.
                var popCPAR_IO = string.Empty;
                if (s_labFieldsFieldNumber.SOLVORA_InfectionOrigin > 0)
                {
                    if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.SOLVORA_InfectionOrigin].FieldFoundInFile)
                    {
                        // Read straight from recordValues by name, so it is not trimmed or
                        // truncated like values in the main loop.
                        popCPAR_IO = DatabaseHelper.NullSafeString(recordValues[CommonFields.Location.InfectionOrigin]);
                    }
                }

                // Uses the protected admission and specimen dates plus the trimmed ward type; with
                // date deletion on, both dates are MinValue here.
                var hospitalDay = CalculateGLASSInfectionOrigin(dateOfAdmission, specimenDate, wardType, popCPAR_IO);
                ((dynamic)insertCommand.Parameters[i]).Value = hospitalDay;
            }

            // Create patient number if it is empty
            if (s_labFieldsFieldNumber.PatientNumber > 0)
            {
                // recordFieldIndex has a PatientID entry only when this field was found, which the
                // write below relies on.
                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.PatientNumber].FieldFoundInFile)
                {
                    // PATIENT NUMBER field should always be present, we check this in EvaluateLaboratoryFields
                    if (string.IsNullOrEmpty(patientNumber) && string.IsNullOrWhiteSpace(patientNumber))
                    {
                        // For Sweden use special rule for generating patient number from Specimen ID
                        if (Globals.Laboratory.CountryCode == "SWE")
                        {
                            // Whitespace-only specimen numbers are not used; the value was already
                            // trimmed, so a blank one is empty.
                            if (!string.IsNullOrWhiteSpace(specimenNumber))
                            {
                                patientNumber = specimenNumber;
                            }
                            else
                            {
                                // The field's dbLength is passed so the generated ID fits the
                                // column.
                                patientNumber = modDatabaseTools.GeneratePatientIDFromName(firstName, lastName, fullName, m1_AnalysisLabDataFields[s_labFieldsFieldNumber.PatientNumber].dbLength);
                            }
                        }
                        else
                        {
                            patientNumber = modDatabaseTools.GeneratePatientIDFromName(firstName, lastName, fullName, m1_AnalysisLabDataFields[s_labFieldsFieldNumber.PatientNumber].dbLength);
                        }

                        // The generated number is written to the parameter, so with protection on
                        // the step below hashes it.
                        ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.PatientID]]).Value = patientNumber;
                    }
                }
            }

            // These steps run after all parameters are filled, so they work on truncated, trimmed,
            // organism-corrected and date-protected values.
            if (Globals.s_analysisOptions.EncryptPatientInfo)
            {
                // Protect encrypted values
                foreach (string item in recordFieldIndex.Keys.Intersect(Globals.Laboratory.EncryptionSettings.EncryptedFields))
                {
                    // Reads the value already in the parameter, so date fields are converted to
                    // text before hashing.
                    string fieldValue = DatabaseHelper.NullSafeString(((dynamic)insertCommand.Parameters[recordFieldIndex[item]]).Value);
                    if (!string.IsNullOrEmpty(fieldValue))
                    {
                        // Output length is the smaller of the column length and
                        // EncryptedFieldLength; the key combines SecretWord, LaboratoryCode and
                        // CountryCode, so the same input hashes differently per laboratory and
                        // country.
                        var encryptedValue = modDatabaseTools.HashString(fieldValue, Math.Min(m1_AnalysisLabDataFields[recordFieldIndex2[item]].dbLength, Globals.Laboratory.EncryptionSettings.EncryptedFieldLength), specimenNumeric, Globals.Laboratory.EncryptionSettings.SecretWord + Globals.Laboratory.LaboratoryCode + Globals.Laboratory.CountryCode, Globals.Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue, Globals.Laboratory.EncryptionSettings.HexadecimalProtectedValue);

                        ((dynamic)insertCommand.Parameters[recordFieldIndex[item]]).Value = encryptedValue;
                    }
                }

                // Protect deleted values
                foreach (string item in recordFieldIndex.Keys.Intersect(Globals.Laboratory.EncryptionSettings.DeletedFields))
                    ((dynamic)insertCommand.Parameters[recordFieldIndex[item]]).Value = DBNull.Value;

                // final steps for DateOfBirth, Age and organism processing after other fields are processed
                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.DateOfBirth].FieldFoundInFile)
                {
                    // Runs after the encrypted and deleted field steps, so for non-FIN countries
                    // the options below rewrite the DATE OF BIRTH parameter even if it was hashed
                    // or deleted above.
                    switch (Globals.Laboratory.CountryCode ?? "")
                    {
                        // FIN IDs do not depend on DATE OF BIRTH, SKIP
                        case "FIN":
                            {
                                break;
                            }

                        default:
                            {
                                // IDs only for holders of DATE OF BIRTH field and field is not empty
                                if (dateOfBirth != DateTime.MinValue)
                                {
                                    // Works from dateOfBirth, which already has the date shift
                                    // applied; a setting matching none of these options leaves the
                                    // parameter as earlier steps left it.
                                    switch (Globals.Laboratory.EncryptionSettings.DateOfBirthProtection ?? "")
                                    {
                                        case var case19 when case19 == (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""):
                                            {
                                                ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.DateOfBirth]]).Value = DBNull.Value;
                                                break;
                                            }

                                        case var case20 when case20 == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""):
                                            {
                                                ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.DateOfBirth]]).Value = new DateTime(dateOfBirth.Year, dateOfBirth.Month, 1);
                                                break;
                                            }

                                        case var case21 when case21 == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""):
                                            {
                                                ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.DateOfBirth]]).Value = new DateTime(dateOfBirth.Year, 1, 1);
                                                break;
                                            }

                                        case var case22 when case22 == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? ""):
                                        case var case23 when case23 == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthCaptura ?? ""):
                                            {
                                                DateTime actualDate, finalDateValue;
                                                // The reference date is the specimen date if
                                                // present, otherwise the data-entry date, otherwise
                                                // MinValue.
                                                if (specimenDate == DateTime.MinValue && dateOfDataEntry == DateTime.MinValue)
                                                {
                                                    actualDate = DateTime.MinValue;
                                                }
                                                else if (specimenDate != DateTime.MinValue)
                                                {
                                                    actualDate = specimenDate;
                                                }
                                                else
                                                {
                                                    actualDate = dateOfDataEntry;
                                                }

                                                // setting finalDateValue to  MinValue helps us determine
                                                // whether DOB-Protection is valid and protects against errors
                                                if ((Globals.Laboratory.EncryptionSettings.DateOfBirthProtection ?? "") == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? ""))
                                                {
                                                    // ToHipaaDate and ToCapturaDate receive both dates;
                                                    // a MinValue result is stored as DBNull below.
                                                    finalDateValue = dateOfBirth.ToHipaaDate(actualDate);
                                                }
                                                else
                                                {
                                                    finalDateValue = dateOfBirth.ToCapturaDate(actualDate);
                                                }

                                                // A MinValue from the conversion becomes DBNull
                                                // instead of being stored as a date.
                                                if (finalDateValue == DateTime.MinValue)
                                                {
                                                    ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.DateOfBirth]]).Value = DBNull.Value;
                                                }
                                                else
                                                {
                                                    ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.DateOfBirth]]).Value = finalDateValue;
                                                }

                                                break;
                                            }
                                    }
                                }

                                break;
                            }
                    }
                }

                // AGE
                if (m1_AnalysisLabDataFieldsOtherInfo[s_labFieldsFieldNumber.Age].FieldFoundInFile)
                {
                    // Runs after the encrypted and deleted field steps and writes from the local
                    // age text, so any option other than NoChange replaces an earlier hash or
                    // deletion of AGE.
                    switch (Globals.Laboratory.EncryptionSettings.AgeProtection ?? "")
                    {
                        case var case24 when case24 == (DataProtectionConfiguration.AgeProtectionOptions.Delete ?? ""):
                            {
                                // delete
                                ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.Age]]).Value = DBNull.Value;
                                break;
                            }

                        // NoChange keeps whatever the parameter holds, including a hashed or
                        // deleted value from the steps above.
                        case var case25 when case25 == (DataProtectionConfiguration.AgeProtectionOptions.NoChange ?? ""):
                            {
                                // no processing
                                break;
                            }

                        default:
                            {

                                // if age is not something that can be converted to a valid int then assume 0
                                if (int.TryParse(age, out i))
                                {
                                    // i is reused to hold the parsed age; it is no longer needed
                                    // as a parameter position at this point. An unrecognised
                                    // option leaves the parameter unchanged.
                                    switch (Globals.Laboratory.EncryptionSettings.AgeProtection ?? "")
                                    {
                                        case var case26 when case26 == (DataProtectionConfiguration.AgeProtectionOptions.AgeInYears ?? ""):
                                            {

                                                // in-years
                                                ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.Age]]).Value = age;
                                                break;
                                            }

                                        // Ages above MaxHipaaAge are replaced by MaxHipaaAge as
                                        // text, other ages are stored unchanged; for example, if
                                        // the limit were 80, "95" would be stored as "80" while
                                        // "70" stays "70".
                                        case var case27 when case27 == (DataProtectionConfiguration.AgeProtectionOptions.AgeHipaa ?? ""):
                                            {

                                                // HIPAA
                                                if (i > DateTimeExtensions.MaxHipaaAge)
                                                {
                                                    ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.Age]]).Value = DateTimeExtensions.MaxHipaaAge.ToString();
                                                }
                                                else
                                                {
                                                    ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.Age]]).Value = age;
                                                }

                                                break;
                                            }

                                        // Same capping as above but against MaxCapturaAge.
                                        case var case28 when case28 == (DataProtectionConfiguration.AgeProtectionOptions.AgeCaptura ?? ""):
                                            {

                                                // Captura
                                                if (i > DateTimeExtensions.MaxCapturaAge)
                                                {
                                                    ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.Age]]).Value = DateTimeExtensions.MaxCapturaAge.ToString();
                                                }
                                                else
                                                {
                                                    ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.Age]]).Value = age;
                                                }

                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    ((dynamic)insertCommand.Parameters[recordFieldIndex[CommonFields.Origin.Age]]).Value = 0.ToString();
                                }

                                break;
                            }
                    }
                }
            }

            // Add record to the temp file
            insertCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Reports either the file being loaded or a free-text message, with the count of records
        /// handled so far.
        /// </summary>
        static void PrintAnalysisRunningTotals(bool analyzingData, long recordCount, string progressMessage = "")
        {
            // During analysis progressMessage takes the place of the file name.
            string filename;
            if (analyzingData == false)
            {
                // Requires s_currentAnalysisFilename to have been set for the file being loaded.
                filename = s_currentAnalysisFilename.FileName;
            }
            else
            {
                // Defaults to an empty string when the caller passes no message.
                filename = progressMessage;
            }

            // Notify parent form about progress
            ReportProgress?.Invoke(analyzingData, filename, recordCount);
        }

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
