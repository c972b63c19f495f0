/*
 * Turns the raw values of one imported record, held in each field's CurrentLocalValue inside the
 * shared Globals.BacLinkFields array, into the export-side text, date and boolean values of the
 * same fields. ProcessLocalValues takes no record as input and works entirely on shared state: the
 * field array, the index table Globals.FieldNumber, the import configuration, the static
 * dictionary entry arrays and other static fields of ImportRoutines. Organism, specimen type and
 * location are decoded through DictionaryCodeLookup, whose by-ref outputs (organism type, numeric
 * specimen code, department, institution, ward type) are kept in locals. Dates and names are
 * parsed into further locals before one generic pass over every field uses all of them as
 * fallbacks. Configured overrides for the formats listed in PrilaLia_Exports are written after
 * that pass, so they replace what it produced.
 */
using System;
using System.Data.SQLite;
using System.Linq;
using Microsoft.VisualBasic;
using static TorroTec.BacLinkConfigurationLibrary;
using static TorroTec.TorroTec_Resources.Resources;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        #region " PRIVATE "

        /// <summary>
        /// Fills the CALNEVIO-side values (CurrentCalnevioText, CurrentCalnevioDate,
        /// CurrentCalnevioBoolean) of every field for the record just read, working from
        /// CurrentLocalValue. The steps run in a set order: clear outputs, apply fixed values,
        /// decode the organism, specimen and location, read dates, split names, run the generic
        /// field pass, then apply the PrilaLia overrides. The generic pass reads locals filled by the
        /// earlier steps, such as department, firstName, dob and numericSpecimenType, so it must
        /// stay after them. calnevioGram receives the organism type from the organism lookup and is
        /// later used for the OrganismType field.
        /// </summary>
        private static void ProcessLocalValues(ref string calnevioGram)
        {

            // Do whatever conversions/calculations are required after we have
            // read all the information for a single record

            int i, age;
            // Filled by ParseDelimitedLine from the marker list that comes with the organism; the
            // marker loop reads it from index 1 up to its UBound.
            string[] organismTestsArray;
            int iLastName, iFirstName;
            // Only the Age case of the generic pass sets age. In the free-text age path a number
            // above 130 is not copied in, so age keeps this starting 0.
            age = 0;
            string components = null;
            int iLoop;
            string organismTests;
            organismTests = string.Empty;
            string component = string.Empty;
            // Two steps share this flag: the location lookup writes it by reference, and the
            // free-text age parser later reuses it as its letter-found flag, so the lookup's value
            // is overwritten once that parser runs.
            bool matchFlag = false;
            // patientType is assigned only inside the Age case of the generic pass, and only when
            // the age comes from the birth and specimen dates.
            string patientType = string.Empty;
            // default(DateTime) equals DateTime.MinValue, which the age step treats as a missing
            // date; a failed TryParseExact also leaves MinValue, so an unparsed birth date counts
            // as missing.
            System.DateTime dob = default;
            string department = string.Empty;
            string institution = string.Empty;
            string firstName = string.Empty;
            string lastName = string.Empty;
            string wardType = string.Empty;
            // Starts at MinValue like dob; the age step needs both dates to differ from MinValue
            // before it computes an age from them.
            System.DateTime specimenDate = default;
            // 0 means the specimen lookup returned no numeric code; the SpecimenTypeNumeric case
            // turns 0 into empty text rather than writing "0".
            int numericSpecimenType = 0;
            TorroTec.DictionaryInfoEntry[] emptyDictionaryEntries = // empty dictionaries used for location and generic lookups
                new TorroTec.DictionaryInfoEntry[0];
            System.DateTime admissionDate = default;
            string nhsnLocationCode = string.Empty;

            // Do the basic field initialization first. Needs to be the first step.

            int iLoop1 = Globals.BacLinkFields.Length - 1;
            // Clearing must come before any step writes export-side values; otherwise text and
            // dates from the previous record would stay in fields this record leaves untouched.
            // This loop and every later loop over BacLinkFields start at 1, so element 0 is never
            // cleared, assigned or decoded by them.
            for (iLoop = 1; iLoop <= iLoop1; iLoop++)
            {
                // The ref local aliases the array element, so the assignments through it change
                // BacLinkFields directly.
                ref TorroTec.Type_ImportExportFields bacLinkField = ref Globals.BacLinkFields[iLoop];
                bacLinkField.ImportField.CurrentCalnevioText = string.Empty;
                // MinValue serves as the no-date marker; it is also what a failed TryParseExact
                // produces below.
                bacLinkField.ImportField.CurrentCalnevioDate = DateTime.MinValue;
            }

            // First assign the LocalValue strings that have fixed values from configuration file

            int iLoop2 = Globals.BacLinkFields.Length - 1;
            for (iLoop = 1; iLoop <= iLoop2; iLoop++)
            {
                // Test method and test guideline take no fixed value here, and the generic pass
                // skips them too, so their export-side text stays as cleared above.
                if (iLoop != Globals.FieldNumber.TestMethod && iLoop != Globals.FieldNumber.TestGuideline)
                {
                    ref TorroTec.Type_ImportExportFields bacLinkField = ref Globals.BacLinkFields[iLoop];
                    // A configured fixed value replaces whatever the record supplied for that
                    // field, even a non-empty one; the value is trimmed before it is stored.
                    if (!string.IsNullOrEmpty(bacLinkField.ImportField.LocalFixedValue) && bacLinkField.ImportField.LocalFixedValue is object)
                    {
                        Globals.BacLinkFields[iLoop].ImportField.CurrentLocalValue = bacLinkField.ImportField.LocalFixedValue.Trim();
                    }
                }
            }

            // Assign basic patient and specimen number for ease of referncing them later

            ref TorroTec.Type_StandardFields fieldNumber = ref Globals.FieldNumber;
            // Kept in static fields so the age warning can name the record. They are read after
            // the fixed values are applied, so a configured fixed specimen or patient number is
            // what the warning shows.
            s_currentSpecimenNumber = Globals.BacLinkFields[fieldNumber.SpecimenNumber].ImportField.CurrentLocalValue;
            s_currentPatientNumber = Globals.BacLinkFields[fieldNumber.PatientNumber].ImportField.CurrentLocalValue;

            // ORGANISMS: the local organism is decoded into the CALNEVIO organism code and organism type.
            // Resistance markers that come with the organism are extracted afterwards.

            if (fieldNumber.Organism > 0)
            {
                // Of this lookup's by-ref outputs only calnevioGram (the organism type) and
                // organismTests (the marker list) are read back; the placeholder locals receive
                // the other outputs, which are then dropped.
                string setOrganismName = "";
                string placeHolderString = "";
                string placeHolderString1 = "";
                string placeHolderString2 = "";
                bool placeHolderBool = false;
                string placeHolderString3 = "";
                bool trackNewCodes = true;
                // Decode the local organism into CALNEVIO organism
                Globals.BacLinkFields[fieldNumber.Organism].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                    Globals.BacLinkFields[fieldNumber.Organism].ImportField.CurrentLocalValue, ref s_organismDictionaryEntries, ref s_masterOrganismDictionaryEntries, ref calnevioGram, ref fieldNumber.Organism,
                    setOrganismName, ref placeHolderString, ref placeHolderString1, ref placeHolderString2, ref placeHolderBool, ref organismTests, ref placeHolderString3, trackNewCodes);

                // Extract the resistance marker results listed with the organism
                organismTestsArray = new string[1];
                int argstartPosition = 0;
                // After the lookup, organismTests holds the comma-separated marker list that came
                // with the organism, not a single code. The loop below starts at 1, so element 0
                // of the parsed array is not examined.
                TorroTec.Misc.ParseDelimitedLine(organismTests, ",", false, ref argstartPosition, ref organismTestsArray, 0, true);
                // UBound gives the highest index of the parsed array; if it stays at its initial
                // length of one, UBound is 0 and no marker is read.
                int iLoop3 = Microsoft.VisualBasic.Information.UBound(organismTestsArray, 1);
                for (iLoop = 1; iLoop <= iLoop3; iLoop++)
                {
                    // InStr is 1-based and returns 0 when there is no "(", so an entry without a
                    // bracket is ignored. Example: for "XY(+)" the bracket is at 3, the name is
                    // the first 2 characters "XY" and the sign is the character at position 4,
                    // "+".
                    i = Strings.InStr(organismTestsArray[iLoop], "(", Microsoft.VisualBasic.CompareMethod.Binary);
                    if (i > 0)
                    {
                        // if there is a + or - sign just inside the bracket, take it and process
                        component = Strings.Left(organismTestsArray[iLoop], i - 1);
                        // organismTests is reused as scratch for the one-character sign; the
                        // marker list it held has already been split into organismTestsArray.
                        organismTests = Strings.Mid(organismTestsArray[iLoop], i + 1, 1);
                        // Any other character after the bracket, for example "XY(?)", stores an
                        // empty value, which replaces whatever that marker field held from the
                        // file.
                        if (organismTests != "+" && organismTests != "-")
                        {
                            organismTests = string.Empty;
                        }
                        // The match against the marker code constants is exact and case-sensitive,
                        // and the name is not trimmed, so a leading space or another casing leaves
                        // the marker unassigned. The values stored here are decoded later by the
                        // dictionary branch of the generic pass.
                        switch (component ?? "")
                        {
                            case var @case when @case == (TorroTec.CommonFields.Microbiology.MRSA ?? ""):
                                {
                                    Globals.BacLinkFields[fieldNumber.MRSA].ImportField.CurrentLocalValue = organismTests;
                                    break;
                                }
                            case var case1 when case1 == (TorroTec.CommonFields.Microbiology.VRE ?? ""):
                                {
                                    Globals.BacLinkFields[fieldNumber.VRE].ImportField.CurrentLocalValue = organismTests;
                                    break;
                                }
                            case var case2 when case2 == (TorroTec.CommonFields.Microbiology.BetaLactamase ?? ""):
                                {
                                    Globals.BacLinkFields[fieldNumber.BetaLactamase].ImportField.CurrentLocalValue = organismTests;
                                    break;
                                }
                            case var case3 when case3 == (TorroTec.CommonFields.Microbiology.ESBL ?? ""):
                                {
                                    Globals.BacLinkFields[fieldNumber.ESBL].ImportField.CurrentLocalValue = organismTests;
                                    break;
                                }
                            case var case4 when case4 == (TorroTec.CommonFields.Microbiology.InducibleClindamycinResistance ?? ""):
                                {
                                    Globals.BacLinkFields[fieldNumber.InducibleClindamycin].ImportField.CurrentLocalValue = organismTests;
                                    break;
                                }
                            case var case5 when case5 == (TorroTec.CommonFields.Microbiology.CarbapenemResistance ?? ""):
                                {
                                    Globals.BacLinkFields[fieldNumber.Carbapenemase].ImportField.CurrentLocalValue = organismTests;
                                    break;
                                }
                            case var case6 when case6 == (TorroTec.CommonFields.Microbiology.BLNAR ?? ""):
                                {
                                    Globals.BacLinkFields[fieldNumber.BLNAR].ImportField.CurrentLocalValue = organismTests;
                                    break;
                                }
                            case var case7 when case7 == (TorroTec.CommonFields.Microbiology.AmpC ?? ""):
                                {
                                    Globals.BacLinkFields[fieldNumber.AmpC].ImportField.CurrentLocalValue = organismTests;
                                    break;
                                }
                        }
                    }
                }
            }

            // The original organism is filled only when the file left it empty, so a supplied
            // original value is kept; the specimen-type copy below behaves differently.
            if (fieldNumber.OrganismOriginal > 0 && string.IsNullOrEmpty(Globals.BacLinkFields[fieldNumber.OrganismOriginal].ImportField.CurrentLocalValue))
            {
                Globals.BacLinkFields[fieldNumber.OrganismOriginal].ImportField.CurrentLocalValue = Globals.BacLinkFields[fieldNumber.Organism].ImportField.CurrentLocalValue;
            }

            // SPECIMEN TYPE: 

            if (fieldNumber.SpecimenType > 0)
            {
                // Only dummy, which receives the numeric specimen code as text, is read back from
                // this lookup; the placeholder outputs are dropped.
                string dummy = string.Empty;
                bool placeHolderBool = false;
                bool trackNewCodes = true;
                string placeHolderString = string.Empty;
                string placeHolderString1 = string.Empty;
                string placeHolderString2 = string.Empty;
                string placeHolderString3 = string.Empty;
                string placeHolderString4 = string.Empty;
                // Decode the local specimen type into CALNEVIO specimen type and its numeric code
                Globals.BacLinkFields[fieldNumber.SpecimenType].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                    Globals.BacLinkFields[fieldNumber.SpecimenType].ImportField.CurrentLocalValue, ref s_specimenDictionaryEntries, ref s_masterSpecimenDictionaryEntries, ref dummy, ref fieldNumber.SpecimenType,
                    string.Empty, ref placeHolderString, ref placeHolderString1, ref placeHolderString2, ref placeHolderBool, ref placeHolderString3,
                    ref placeHolderString4, trackNewCodes);

                // An empty code maps to 0, which later becomes empty text in the
                // SpecimenTypeNumeric field.
                if (!string.IsNullOrEmpty(dummy))
                {
                    numericSpecimenType = TorroTec.NumericExtensions.ToInvariantInt(dummy);
                }
                else
                {
                    numericSpecimenType = 0;
                }
            }

            if (fieldNumber.SpecimenTypeOriginal > 0)
            {
                // The original specimen type is overwritten with the raw local value whether or
                // not the file supplied one.
                Globals.BacLinkFields[fieldNumber.SpecimenTypeOriginal].ImportField.CurrentLocalValue = Globals.BacLinkFields[fieldNumber.SpecimenType].ImportField.CurrentLocalValue;
            }

            // WARDS AND LOCATIONS
            // The location lookup also provides department, institution and ward type.

            if (fieldNumber.Location > 0)
            {
                // The two placeholder strings receive by-ref outputs of the location lookup that
                // are not read.
                bool trackNewCodes = true;
                string placeHolderString = string.Empty;
                string placeHolderString1 = string.Empty;
                // Besides the ward code, this lookup fills department, institution, wardType,
                // nhsnLocationCode and matchFlag as by-ref outputs. Department, institution and ward type are
                // used later only when the file's own field for them is empty.
                Globals.BacLinkFields[fieldNumber.Location].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                    Globals.BacLinkFields[fieldNumber.Location].ImportField.CurrentLocalValue, ref s_wardDictionaryEntries, ref emptyDictionaryEntries, ref department, ref fieldNumber.Location,
                    string.Empty, ref institution, ref wardType, ref nhsnLocationCode, ref matchFlag, ref placeHolderString, ref placeHolderString1,
                    trackNewCodes);
            }

            // DATES

            if (fieldNumber.SpecimenDate > 0)
            {
                // With BacLinkInputFileFormats.dBASE dates are read as eight-digit year-month-day
                // text. TryParseExact with a null provider uses the current culture, and on
                // failure it sets specimenDate to DateTime.MinValue, so an unparseable value
                // counts as missing in the age step.
                if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.dBASE ?? ""))
                {
                    System.DateTime.TryParseExact(Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.CurrentLocalValue, "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out specimenDate);
                }
                else
                {
                    // Other formats go through DateFormatFix with the field's DateField setting.
                    specimenDate = DateFormatFix(Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.CurrentLocalValue, Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.DateField);
                }
                // Stored on the field so later steps can read it there; the age step itself uses
                // the local specimenDate.
                Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.CurrentCalnevioDate = specimenDate; // Useful later
            }

            if (fieldNumber.DateOfBirth > 0)
            {
                if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.dBASE ?? ""))
                {
                    // Same parse as for the specimen date; the result in dob is what the age step
                    // compares against MinValue and the specimen date.
                    System.DateTime.TryParseExact(Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.CurrentLocalValue, "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out dob);
                }
                else
                {
                    dob = DateFormatFix(Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.CurrentLocalValue, Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.DateField);
                }
                Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.CurrentCalnevioDate = dob; // Useful later
            }

            if (fieldNumber.DateAdmission > 0)
            {
                if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.dBASE ?? ""))
                {
                    // The parsed admission date goes to the field; the local admissionDate is
                    // reused below for the finalized date.
                    System.DateTime.TryParseExact(Globals.BacLinkFields[fieldNumber.DateAdmission].ImportField.CurrentLocalValue, "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out admissionDate);
                }
                else
                {
                    admissionDate = DateFormatFix(Globals.BacLinkFields[fieldNumber.DateAdmission].ImportField.CurrentLocalValue, Globals.BacLinkFields[fieldNumber.DateAdmission].ImportField.DateField);
                }
                Globals.BacLinkFields[fieldNumber.DateAdmission].ImportField.CurrentCalnevioDate = admissionDate;
            }

            if (fieldNumber.DateFinalized > 0)
            {
                if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.dBASE ?? ""))
                {
                    // admissionDate serves as scratch for the finalized date, so after this block
                    // the local no longer holds the admission date; read the DateAdmission field
                    // for that.
                    System.DateTime.TryParseExact(Globals.BacLinkFields[fieldNumber.DateFinalized].ImportField.CurrentLocalValue, "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out admissionDate);
                }
                else
                {
                    admissionDate = DateFormatFix(Globals.BacLinkFields[fieldNumber.DateFinalized].ImportField.CurrentLocalValue, Globals.BacLinkFields[fieldNumber.DateFinalized].ImportField.DateField);
                }
                Globals.BacLinkFields[fieldNumber.DateFinalized].ImportField.CurrentCalnevioDate = admissionDate;
            }

            // Name processing

            if (fieldNumber.FullName > 0)
            {
                // If full name is present it is presumed to have all the information
                components = Globals.BacLinkFields[Globals.FieldNumber.FullName].ImportField.CurrentLocalValue;
                // An empty full name leaves firstName and lastName empty, so the FirstName and
                // LastName fields get only what the file itself supplies.
                if (!string.IsNullOrEmpty(components))
                {
                    // InStr returns 0 when the character is absent. A comma takes priority over a
                    // space: "XY, AB" has its comma at 3, giving lastName "XY" and firstName "AB"
                    // after trimming, even though a space is present.
                    iFirstName = Strings.InStr(components, ",", Microsoft.VisualBasic.CompareMethod.Binary);
                    iLastName = Strings.InStr(components, " ", Microsoft.VisualBasic.CompareMethod.Binary);
                    if (iFirstName != 0)
                    {
                        // Assume lastname, firstname
                        firstName = Strings.Trim(Strings.Mid(components, iFirstName + 1));
                        lastName = Strings.Trim(Strings.Left(components, iFirstName - 1));
                    }
                    else if (iLastName != 0)
                    {
                        // Assume firstname lastname
                        firstName = Strings.Trim(Strings.Left(components, iLastName - 1));
                        // Split at the first space: "AB CD EF" gives firstName "AB" and lastName
                        // "CD EF".
                        lastName = Strings.Trim(Strings.Mid(components, iLastName + 1));
                    }
                    else
                    {
                        firstName = string.Empty;
                        // With neither a comma nor a space the whole text is taken as the last
                        // name.
                        lastName = components;
                    }
                }
                // Both parts are cut to the export lengths of the FirstName and LastName fields
                // before they serve as fallbacks; with a dbLength of 3, "ABCD" becomes "ABC".
                firstName = Strings.Trim(Strings.Left(firstName, Globals.BacLinkFields[Globals.FieldNumber.FirstName].ExportField.dbLength));
                lastName = Strings.Trim(Strings.Left(lastName, Globals.BacLinkFields[Globals.FieldNumber.LastName].ExportField.dbLength));
            }

            // Do the next 'generic' fields 

            int iLoop4 = Globals.BacLinkFields.Length - 1;
            // Several cases below read locals filled by the steps above (department, institution,
            // wardType, firstName, lastName, numericSpecimenType, calnevioGram, dob,
            // specimenDate). Fields are visited in index order, so a value one case computes, such
            // as patientType, reaches only cases met later in the loop.
            for (iLoop = 1; iLoop <= iLoop4; iLoop++)
            {
                // Organism, specimen type and location keep the export-side text their dedicated
                // lookups set above; test method and test guideline are not touched.
                if (iLoop != Globals.FieldNumber.TestMethod && iLoop != Globals.FieldNumber.TestGuideline && iLoop != Globals.FieldNumber.Organism && iLoop != Globals.FieldNumber.SpecimenType && iLoop != Globals.FieldNumber.Location)
                {
                    ref TorroTec.Type_ImportExportFields bacLinkField = ref Globals.BacLinkFields[iLoop];
                    string decodedString;
                    // A field whose export dictionary list type is TABLE or FILE is decoded from
                    // its local value; the comparison is case-sensitive, so other spellings take
                    // the plain trim below.
                    if ((bacLinkField.ExportField.CodeDictionary.DictListType ?? "") == "TABLE" || (bacLinkField.ExportField.CodeDictionary.DictListType ?? "") == "FILE")
                    {
                        // For table lookups, decode the local value with the code table
                        string args1Name = "";
                        string args3Name = "";
                        string args4Name = "";
                        string args5Name = "";
                        string args6Name = "";
                        string args7Name = "";
                        bool nhsnLocationSave = false;
                        bool trackNewCodes = true;
                        // The field's own index is passed as the field argument and both entry
                        // arrays are empty; only the returned code is kept, the by-ref text and
                        // flag outputs are not read.
                        decodedString = DictionaryCodeLookup(
                            bacLinkField.ImportField.CurrentLocalValue, ref emptyDictionaryEntries, ref emptyDictionaryEntries, ref args1Name, ref iLoop, string.Empty,
                            ref args3Name, ref args4Name, ref args5Name, ref nhsnLocationSave, ref args6Name, ref args7Name,
                            trackNewCodes);
                    }
                    else
                    {
                        // Non-dictionary fields use the local value only trimmed; cutting to the
                        // column length happens in the next step.
                        decodedString = Strings.Trim(bacLinkField.ImportField.CurrentLocalValue);
                    }
                    // Trimmed, cut to the export column length, then trimmed again so a cut that
                    // ends on a space leaves no trailing blank. Example with dbLength 4: "ABC DEF"
                    // is cut to "ABC " and becomes "ABC".
                    string trimmedForeignCodeText = Strings.Trim(Strings.Left(decodedString, bacLinkField.ExportField.dbLength));
                    // The export column type picks the target: DATE fills CurrentCalnevioDate,
                    // BOOLEAN fills CurrentCalnevioBoolean, and every other type fills
                    // CurrentCalnevioText. The match is case-sensitive against these upper-case
                    // names.
                    switch (bacLinkField.ExportField.dbType ?? "")
                    {
                        case "DATE":
                            {
                                // The date of data entry is set to today
                                if ((bacLinkField.ExportField.dbName ?? "") == (TorroTec.CommonFields.Hidden.DateOfDataEntry ?? ""))
                                {
                                    // The imported value is ignored for this field; DateTime.Today
                                    // has no time of day.
                                    bacLinkField.ImportField.CurrentCalnevioDate = DateTime.Today;
                                }
                                else if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.dBASE ?? ""))
                                {
                                    // Dates parsed earlier, such as the specimen date, pass
                                    // through here too when their type is DATE, and
                                    // CurrentCalnevioDate is set again from decodedString, which
                                    // is the dictionary result if the field is table coded.
                                    System.DateTime.TryParseExact(decodedString, "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out bacLinkField.ImportField.CurrentCalnevioDate);
                                }
                                else
                                {
                                    // Same DateFormatFix call as for the dedicated dates, using
                                    // this field's DateField setting.
                                    bacLinkField.ImportField.CurrentCalnevioDate = DateFormatFix(decodedString, bacLinkField.ImportField.DateField);
                                }
                                break;
                            }
                        case "BOOLEAN":
                            {
                                // UCase makes the test case-insensitive, so "true" and "True" give
                                // true, while empty text, "yes" or "1" give false.
                                bacLinkField.ImportField.CurrentCalnevioBoolean = Strings.UCase(decodedString) == "TRUE";
                                break;
                            }

                        default:
                            {
                                // Text fields are routed by their export column name; a name not
                                // matched here goes to the dictionary-or-copy default at the end.
                                switch (bacLinkField.ExportField.dbName ?? "")
                                {
                                    // Country, laboratory and comment take the cut text as it
                                    // stands, which is already the dictionary result if the field
                                    // is table coded.
                                    case var case10 when case10 == (TorroTec.CommonFields.Hidden.Country_A ?? ""):
                                    case var case11 when case11 == (TorroTec.CommonFields.Hidden.Laboratory ?? ""):
                                    case var case12 when case12 == (TorroTec.CommonFields.Other.Comment ?? ""):
                                        {
                                            bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText;
                                            break;
                                        }
                                    // Patient ID and specimen number are trimmed and cut to the
                                    // column length, the same result as trimmedForeignCodeText.
                                    case var case13 when case13 == (TorroTec.CommonFields.Origin.PatientID ?? ""):
                                    case var case14 when case14 == (TorroTec.CommonFields.Specimen.SpecimenNumber ?? ""):
                                        {
                                            // keep the local numbers, NEVER ERASE OR ALTER unless it violates or data integrity at CALNEVIO
                                            bacLinkField.ImportField.CurrentCalnevioText = Strings.Trim(Strings.Left(decodedString, bacLinkField.ExportField.dbLength));
                                            break;
                                        }
                                    // The full name keeps its own text; the split made earlier
                                    // only feeds the first and last name fallbacks.
                                    case var case15 when case15 == (TorroTec.CommonFields.Origin.FullName ?? ""):
                                        {
                                            bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText;
                                            break;
                                        }
                                    case var case16 when case16 == (TorroTec.CommonFields.Origin.LastName ?? ""):
                                        {
                                            // A last name the file supplies wins; the part split
                                            // from the full name is used only when this field is
                                            // empty after trimming.
                                            if (!string.IsNullOrEmpty(trimmedForeignCodeText))
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText;
                                            }
                                            else
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = lastName; // calculated from fullname
                                            }

                                            break;
                                        }
                                    case var case17 when case17 == (TorroTec.CommonFields.Origin.FirstName ?? ""):
                                        {
                                            // Same rule as for the last name, with the first part
                                            // of the full name as fallback.
                                            if (!string.IsNullOrEmpty(trimmedForeignCodeText))
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText;
                                            }
                                            else
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = firstName; // calculated from fullname
                                            }

                                            break;
                                        }
                                    case var case18 when case18 == (TorroTec.CommonFields.Location.Department ?? ""):
                                        {
                                            // Department, institution and ward type follow one
                                            // rule: the file's own value first, else the output of
                                            // the location lookup. Without a location field those
                                            // locals stay empty, and so does the result.
                                            if (!string.IsNullOrEmpty(trimmedForeignCodeText))
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText; // Do not overwrite value from code lookup
                                            }
                                            else
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = department; // may have been calculated by code lookup against dictionary
                                            }

                                            break;
                                        }
                                    case var case19 when case19 == (TorroTec.CommonFields.Location.Institution ?? ""):
                                        {
                                            // Institution comes from the same location lookup as
                                            // department, so both fall back together.
                                            if (!string.IsNullOrEmpty(trimmedForeignCodeText))
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText; // Do not overwrite value from code lookup of location(ward) code
                                            }
                                            else
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = institution; // may have been calculated by code lookup against dictionary
                                            }

                                            break;
                                        }
                                    case var case20 when case20 == (TorroTec.CommonFields.Location.WardType ?? ""):
                                        {
                                            // Ward type uses the same fallback as department and
                                            // institution.
                                            if (!string.IsNullOrEmpty(trimmedForeignCodeText))
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText; // Do not overwrite value from dictionary lookup: local data supersedes dictionary files.
                                            }
                                            else
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = wardType; // may have been calculated by code lookup against dictionary
                                            }

                                            break;
                                        }
                                    case var case21 when case21 == (TorroTec.CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
                                        {
                                            // Specimen Type numeric code is decode from the dictionary file o as number type code and put into the strWHONETtext using t
                                            // the intermediate variable 'numericSpecimenType'.
                                            if (!string.IsNullOrEmpty(trimmedForeignCodeText))
                                            {
                                                // A numeric code the file supplies directly takes
                                                // precedence over the one from the specimen lookup.
                                                bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText;
                                            }
                                            else
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = TorroTec.NumericExtensions.ToInvariant(numericSpecimenType);
                                                // 0 means the specimen lookup gave no numeric code,
                                                // so empty text is written instead of "0".
                                                if (bacLinkField.ImportField.CurrentCalnevioText == "0")
                                                {
                                                    bacLinkField.ImportField.CurrentCalnevioText = string.Empty;
                                                }
                                            }

                                            break;
                                        }
                                    case var case22 when case22 == (TorroTec.CommonFields.Hidden.OrganismType ?? ""):
                                        {
                                            // A file-supplied organism type takes precedence over
                                            // the one the organism lookup returned.
                                            if (!string.IsNullOrEmpty(trimmedForeignCodeText))
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText;
                                            }
                                            else
                                            {
                                                // calnevioGram was set by the organism lookup. It
                                                // stays as passed in when the record has no organism
                                                // field.
                                                bacLinkField.ImportField.CurrentCalnevioText = calnevioGram;
                                            }

                                            break;
                                        }
                                    case var case23 when case23 == (TorroTec.CommonFields.Origin.PatientType ?? ""):
                                        {
                                            if (!string.IsNullOrEmpty(trimmedForeignCodeText))
                                            {
                                                bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText;
                                            }
                                            else
                                            {
                                                // patientType is non-empty here only when the Age
                                                // field was handled earlier in this loop, meaning it
                                                // has a lower index, and its age came from the birth
                                                // and specimen dates.
                                                bacLinkField.ImportField.CurrentCalnevioText = patientType; // Calculated by dictionary lookup
                                            }

                                            break;
                                        }

                                    // Pseudofield being processed.
                                    case var case24 when case24 == (TorroTec.CommonFields.Origin.Age ?? ""):
                                        {
                                            // Age can be calculated if the date of birth and the specimen date are available.
                                            string placeholderAge = string.Empty;
                                            // Both field numbers must be configured and both dates
                                            // must differ from MinValue, meaning both parsed;
                                            // otherwise the age is read from the field's own text
                                            // in the branch below.
                                            if (Globals.FieldNumber.DateOfBirth > 0 && Globals.FieldNumber.SpecimenDate > 0 && dob != DateTime.MinValue && specimenDate != DateTime.MinValue)
                                            {
                                                // A birth date after the specimen date only raises a
                                                // warning through ConversionMessage, and the ?. call
                                                // drops it when no handler is attached. The
                                                // calculation below still runs, and a negative
                                                // result becomes an empty age.
                                                if (dob > specimenDate)
                                                {
                                                    // Can happen in some data sets where the data archiving procedures lead to loss of data integrity 
                                                    string warningMessage = TheSpecimenDatePrecedesTheDateOfBirth + @" " + DateOfBirth + @" = " + dob.ToString(TorroTec.DateFormatStrings.ThreeLetterMonth) + @", " + SpecimenDate + @" = " + specimenDate.ToString(TorroTec.DateFormatStrings.ThreeLetterMonth) + @", " + SpecimenNumber + @" = " + s_currentSpecimenNumber + @", " + IdentificationNumber + @" = " + s_currentPatientNumber;
                                                    ConversionMessage?.Invoke(warningMessage);
                                                    placeholderAge = string.Empty;
                                                }

                                                // DateDiff by year counts calendar year boundaries
                                                // crossed, not full years, hence the adjustment
                                                // below. Example: born on day 20 of month 5,
                                                // specimen on day 10 of month 3 five calendar years
                                                // later; DateDiff gives 5, the birthday in the
                                                // specimen's year is still ahead, so age becomes 4.
                                                age = System.Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Year, dob, specimenDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1));
                                                // Adjust
                                                if (specimenDate < DateAndTime.DateSerial(System.Threading.Thread.CurrentThread.CurrentCulture.Calendar.GetYear(specimenDate), System.Threading.Thread.CurrentThread.CurrentCulture.Calendar.GetMonth(dob), System.Threading.Thread.CurrentThread.CurrentCulture.Calendar.GetDayOfMonth(dob)))
                                                {
                                                    // Date didn't happen yet this year, subtract one from age
                                                    age -= 1;
                                                }

                                                // Negative ages give empty text, 0 switches to
                                                // months or days, and positive ages are written as a
                                                // plain number of years.
                                                switch (age)
                                                {
                                                    case var case25 when case25 < 0:
                                                        {
                                                            placeholderAge = string.Empty;
                                                            break;
                                                        }
                                                    case 0:
                                                        {
                                                            // Months are counted like years: DateDiff by month
                                                            // counts month boundaries, and one is taken off when
                                                            // the birth day of month has not yet come in the
                                                            // specimen's month. Example: birth on day 25,
                                                            // specimen on day 4 of the next month; DateDiff
                                                            // gives 1, day 4 is before day 25, so 0 months.
                                                            age = System.Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Month, dob, specimenDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1));
                                                            // Adjust
                                                            if (specimenDate < DateAndTime.DateSerial(System.Threading.Thread.CurrentThread.CurrentCulture.Calendar.GetYear(specimenDate), System.Threading.Thread.CurrentThread.CurrentCulture.Calendar.GetMonth(specimenDate), System.Threading.Thread.CurrentThread.CurrentCulture.Calendar.GetDayOfMonth(dob)))
                                                            {
                                                                // Date didn't happen yet this year, subtract one from age in months
                                                                age -= 1;
                                                            }

                                                            if (age == 0)
                                                            {
                                                                // Under one month the age is a day count with a "d"
                                                                // suffix; a gap of 10 days gives "10d".
                                                                age = System.Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, dob, specimenDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1));
                                                                placeholderAge = age.ToString() + "d";
                                                            }
                                                            else
                                                            {
                                                                // A positive month count is written with an "m"
                                                                // suffix, for example "7m".
                                                                placeholderAge = age.ToString() + "m";
                                                            }

                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            // Negative and zero ages are taken by the cases
                                                            // above, so only positive year counts are written
                                                            // here.
                                                            if (age > 0)
                                                            {
                                                                placeholderAge = age.ToString();
                                                            }

                                                            break;
                                                        }
                                                }

                                                // Calculate patient type from the age in days, months, years
                                                if (string.IsNullOrEmpty(placeholderAge))
                                                {
                                                    // Without a computed age patientType stays empty.
                                                    patientType = string.Empty;
                                                }
                                                else
                                                {
                                                    // The last character carries the unit: "d" means
                                                    // days, "m" months, "w" weeks, and a digit means
                                                    // whole years.
                                                    switch (Strings.Right(placeholderAge, 1) ?? "")
                                                    {
                                                        // An age counted in days means under one month,
                                                        // which is classed as newborn.
                                                        case "d":
                                                            {
                                                                patientType = TorroTec.PatientTypes.Newborn.Code;
                                                                break;
                                                            }
                                                        case "m":
                                                            {
                                                                // Val reads the leading number, so "7m" gives 7 and
                                                                // a pediatric patient type; "0m" would give newborn.
                                                                if (Conversion.Val(placeholderAge) > 0)
                                                                {
                                                                    patientType = TorroTec.PatientTypes.Pediatric.Code;
                                                                }
                                                                else
                                                                {
                                                                    patientType = TorroTec.PatientTypes.Newborn.Code;
                                                                }

                                                                break;
                                                            }
                                                        case "w":
                                                            {
                                                                // A week count yields no patient type.
                                                                patientType = string.Empty; // unknown!
                                                                break;
                                                            }

                                                        default:
                                                            {
                                                                // Val reads the plain year count, for example "4"
                                                                // gives 4.
                                                                double ageValue = Conversion.Val(placeholderAge);
                                                                // Whole years from 0 to 18 inclusive are pediatric,
                                                                // so 18 is pediatric and 19 adult.
                                                                if (0d <= ageValue && ageValue <= 18d)
                                                                {
                                                                    patientType = TorroTec.PatientTypes.Pediatric.Code;
                                                                }
                                                                else
                                                                {
                                                                    patientType = TorroTec.PatientTypes.Adult.Code;
                                                                }

                                                                break;
                                                            }
                                                    }
                                                }
                                            }
                                            // Next section run when birthdate was not available
                                            else if (!string.IsNullOrEmpty(decodedString))
                                            {
                                                // This branch runs when the dates are missing or
                                                // unparsed and the field text is non-empty; it sets
                                                // no patient type. Text counts as an age if it is
                                                // numeric with either decimal separator or starts
                                                // with a digit, so "3 months" passes on its first
                                                // character.
                                                if (Microsoft.VisualBasic.Information.IsNumeric(decodedString.Replace(",", ".")) || Microsoft.VisualBasic.Information.IsNumeric(decodedString.Replace(".", ",")) || Microsoft.VisualBasic.Information.IsNumeric(Strings.Left(decodedString, 1)))
                                                {
                                                    // If the first character is a number, this is the age. It may have units
                                                    // after that (like *** years, *** months, *** days)
                                                    decodedString = decodedString.Replace(TorroTec.BacLinkConfigurationLibrary.MultipleFieldOutputDelimiter, string.Empty);
                                                    // After the multi-field delimiter is removed, Val
                                                    // reads the leading number and stops at the first
                                                    // other character: "3 months" gives 3. A value above
                                                    // 130 leaves age at its earlier value, 0 unless set
                                                    // before in this call.
                                                    if (Conversion.Val(decodedString) <= 130)
                                                    {
                                                        // Convert.ToInt32 rounds a fractional Val result to
                                                        // the nearest integer with ties to even, so "1.5"
                                                        // gives 2 and "2.5" gives 2.
                                                        age = System.Convert.ToInt32(Conversion.Val(decodedString));
                                                    }

                                                    // components is reused to hold the unit: the first
                                                    // character, lower-cased, that s_lowercaseAtoZ
                                                    // matches, or empty when none does.
                                                    components = string.Empty;
                                                    int iLoop5;
                                                    int iLoop11 = Strings.Len(decodedString);
                                                    // Mid is 1-based, so the scan runs from 1 to the
                                                    // text length, one character at a time.
                                                    for (iLoop5 = 1; iLoop5 <= iLoop11; iLoop5++)
                                                    {
                                                        component = Strings.Mid(decodedString, iLoop5, 1);
                                                        matchFlag = false;
                                                        switch ((Strings.LCase(component) ?? ""))
                                                        {
                                                            case var case26 when s_lowercaseAtoZ.IsMatch(case26):
                                                                {
                                                                    components = Strings.LCase(component);
                                                                    matchFlag = true;
                                                                    break;
                                                                }
                                                        }

                                                        // The scan stops at the first match, so only the
                                                        // first matching character decides the unit.
                                                        if (matchFlag)
                                                        {
                                                            break;
                                                        }
                                                    }

                                                    // Common shorthands for age
                                                    switch (components ?? "")
                                                    {
                                                        case "d":
                                                            {
                                                                // Day counts above 31 leave placeholderAge empty.
                                                                if (age <= 31)
                                                                {
                                                                    placeholderAge = age.ToString() + "d";
                                                                }

                                                                break;
                                                            }
                                                        case "m":
                                                            {
                                                                // 0 to 12 months stay in months ("9m"), 13 to 23
                                                                // months are written as one year ("18 months" gives
                                                                // "1"), and anything else gives empty text.
                                                                switch (age)
                                                                {
                                                                    case object _ when 0 <= age && age <= 12:
                                                                        {
                                                                            placeholderAge = age.ToString() + "m";
                                                                            break;
                                                                        }

                                                                    case object _ when 13 <= age && age <= 23:
                                                                        {
                                                                            placeholderAge = "1";
                                                                            break;
                                                                        }

                                                                    default:
                                                                        {
                                                                            placeholderAge = string.Empty;
                                                                            break;
                                                                        }
                                                                }


                                                                break;
                                                            }
                                                        case "w":
                                                        // "s" is treated like "w": up to 52 gives for
                                                        // example "10w", a larger count gives empty text.
                                                        case "s":
                                                            {
                                                                if (age <= 52)
                                                                {
                                                                    placeholderAge = age.ToString() + "w";
                                                                }

                                                                break;
                                                            }

                                                        default:
                                                            {
                                                                // With no unit character, or with one not listed
                                                                // above, the number is taken as years when it lies
                                                                // from 0 to 149, so "45" gives "45".
                                                                if (age >= 0 && age < 150)
                                                                {
                                                                    placeholderAge = age.ToString();
                                                                }

                                                                break;
                                                            }
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // Neither usable dates nor text in the field, so no
                                                // age is written.
                                                placeholderAge = string.Empty; // Age was not available in local data source
                                            }

                                            // Whatever was built, empty included, replaces the
                                            // field's export-side text.
                                            bacLinkField.ImportField.CurrentCalnevioText = placeholderAge; // Value written to the database file
                                            break;
                                        }

                                    default:
                                        {
                                            // Field has not been handled yet, so use a dictionary lookup for other untrated CALNEVIO fields coded by dictionary files

                                            switch (bacLinkField.ExportField.dbName ?? "")
                                            {
                                                // A field with one of these names at an index other
                                                // than the dedicated ones is left with the empty
                                                // text set at the start of the method.
                                                case var case31 when case31 == (TorroTec.CommonFields.Microbiology.Organism ?? ""):
                                                case var case32 when case32 == (TorroTec.CommonFields.Specimen.SpecimenType ?? ""):
                                                case var case33 when case33 == (TorroTec.CommonFields.Location.Ward ?? ""):
                                                    {
                                                        break;
                                                    }
                                                // do nothing because it was handled above. These are not decoded by the generic mechanism.
                                                // Do a dictionary lookup for fields that are table coded but not done yet above.

                                                case var case34 when case34 == (TorroTec.CommonFields.Origin.Sex ?? ""):
                                                // Sex and the resistance markers are decoded by
                                                // dictionary from decodedString. A marker field
                                                // holds "+", "-" or empty when the organism step
                                                // found that marker, and otherwise the value from
                                                // the file or a fixed value.
                                                case var case35 when case35 == (TorroTec.CommonFields.Microbiology.BetaLactamase ?? ""):
                                                case var case36 when case36 == (TorroTec.CommonFields.Microbiology.ESBL ?? ""):
                                                case var case37 when case37 == (TorroTec.CommonFields.Microbiology.InducibleClindamycinResistance ?? ""):
                                                case var case38 when case38 == (TorroTec.CommonFields.Microbiology.MRSA ?? ""):
                                                case var case39 when case39 == (TorroTec.CommonFields.Microbiology.VRE ?? ""):
                                                case var case40 when case40 == (TorroTec.CommonFields.Microbiology.MrsaScreeningTest ?? ""):
                                                case var case41 when case41 == (TorroTec.CommonFields.Microbiology.BLNAR ?? ""):
                                                case var case42 when case42 == (TorroTec.CommonFields.Microbiology.CarbapenemResistance ?? ""):
                                                case var case43 when case43 == (TorroTec.CommonFields.Microbiology.AmpC ?? ""):
                                                    {
                                                        // Output coded using the dictionary file
                                                        // most untreated (tabled) fields come through here

                                                        bool placeholderBooleanb = false;
                                                        // Only the returned code is kept; the by-ref
                                                        // placeholders receive lookup outputs that are not
                                                        // read.
                                                        bool trackNewCodes = true;
                                                        string placeHolderString = string.Empty;
                                                        string placeHolderString1 = string.Empty;
                                                        string placeHolderString2 = string.Empty;
                                                        string placeHolderString3 = string.Empty;
                                                        string placeHolderString4 = string.Empty;
                                                        string placeHolderString5 = string.Empty;
                                                        bacLinkField.ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                                                            decodedString, ref emptyDictionaryEntries, ref emptyDictionaryEntries, ref placeHolderString, ref iLoop, string.Empty,
                                                            ref placeHolderString1, ref placeHolderString2, ref placeHolderString3, ref placeholderBooleanb, ref placeHolderString4,
                                                            ref placeHolderString5, trackNewCodes);
                                                        break;
                                                    }
                                                // Otherwise, it goes into the field, CALNEVIO convention will be used if non-conforming.
                                                default:
                                                    {
                                                        // Any other text field is copied trimmed and cut to
                                                        // the column length.
                                                        bacLinkField.ImportField.CurrentCalnevioText = trimmedForeignCodeText;
                                                        break;
                                                    }

                                            }

                                            break;
                                        }
                                }

                                break;
                            }
                    }
                }
            }

            // PrilaLia provides a run settings mechanism that overrides the imported values to prevent inconsistent exports and dictionary 
            // errors.This is needed because, with PrilaLia, almost all the organiational level data is sent to BacLink from the PrilaLia configuration

            if (TorroTec.BacLinkInputFileFormats.PrilaLia_Exports.Contains(Globals.BaclinkConfig.ImportFile.FileFormat))
            {
                // Each override applies only when its configured value is non-empty and the field
                // exists. It sets both the local and the export-side text, so the two agree, and
                // because it runs last it replaces what the generic pass wrote.
                if (!string.IsNullOrEmpty(s_prilaLiaDataYearOverride) && Globals.FieldNumber.DataYear > 0)
                {
                    // The ref local aliases the field's ImportField, so both assignments change
                    // the array element itself.
                    ref TorroTec.Type_ImportNormalFields argbacLinkField3 = ref Globals.BacLinkFields[Globals.FieldNumber.DataYear].ImportField;
                    argbacLinkField3.CurrentLocalValue = s_prilaLiaDataYearOverride;
                    argbacLinkField3.CurrentCalnevioText = s_prilaLiaDataYearOverride;
                }

                // Same override rule for data representativeness.
                if (!string.IsNullOrEmpty(s_prilaLiaDataRepresentativenessOverride) && Globals.FieldNumber.DataRepresentativeness > 0)
                {
                    ref TorroTec.Type_ImportNormalFields argbacLinkField31 = ref Globals.BacLinkFields[Globals.FieldNumber.DataRepresentativeness].ImportField;
                    argbacLinkField31.CurrentLocalValue = s_prilaLiaDataRepresentativenessOverride;
                    argbacLinkField31.CurrentCalnevioText = s_prilaLiaDataRepresentativenessOverride;
                }

                // Same override rule for the surveillance program.
                if (!string.IsNullOrEmpty(s_prilaLiaSurveillanceProgramOverride) && Globals.FieldNumber.SurveillanceProgram > 0)
                {
                    ref TorroTec.Type_ImportNormalFields argbacLinkField32 = ref Globals.BacLinkFields[Globals.FieldNumber.SurveillanceProgram].ImportField;
                    argbacLinkField32.CurrentLocalValue = s_prilaLiaSurveillanceProgramOverride;
                    argbacLinkField32.CurrentCalnevioText = s_prilaLiaSurveillanceProgramOverride;
                }
            }
        }

        #endregion " PRIVATE "
    }

}
