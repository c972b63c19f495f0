/*
 * Turns input records, either lines of text or database rows, into field values. For the
 * hierarchical Osiris, Sensititre and MicroScan formats it gathers one isolate at a time from
 * several records before writing it. ProcessGeneric splits each record into a 1-based localvalue
 * array. Formats in s_standardProcessingFormats are passed to ProcessNonHierarchicalRecord; the
 * rest fill Globals.BacLinkFields and the s_importAntibioticResults slots, with localdrugcount as
 * the slot counter. Before a patient, specimen or isolate record is stored, CheckProcessIsolate
 * compares its level with the previous one and may call ImportProcessIsolate, which filters the
 * isolate, writes SQLite rows and reinitialises. State between records lives in the caller's ref
 * variables and the two static previous-value fields.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Data.SQLite;
using TorroTec;
using static TorroTec.DatabaseHelper;
using static TorroTec.Misc;
using Information = Microsoft.VisualBasic.Information;
using Strings = Microsoft.VisualBasic.Strings;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        // The last specimen of the Sensititre order lines and the last isolate of the MicroScan
        // result lines, kept from one line of a file to the next.
        private static string s_previousSpecimen = string.Empty;
        private static string s_previousIsolate = string.Empty;
        // The levels of the records of the hierarchical formats, from the patient down to the
        // isolate and its results.
        private const int PatientLevel = 1;
        private const int SpecimenLevel = 2;
        private const int IsolateLevel = 3;

        /// <summary>
        /// Called once per input record. The ref parameters carry state from one record to the
        /// next, so the caller must pass the same variables for every record of a file. parse
        /// chooses how the record is read: "DELIMITED" and "FIXED" read the text in dddd; any other
        /// value reads the current row of accessReader or, when that is null, recordValues. Field n
        /// of the record lands in localvalue[n], and index 0 stays unused.
        /// </summary>
        private static void ProcessGeneric(ref bool cancelConversion, string dddd, bool checkquotes, ref bool newPatient, ref bool newSpecimen, ref bool firstIsolate, ref int previousLevelInHierarchy, ref int localdrugcount, ref string[] localvalue, ref string[] localvalue0, ref int locRecordTestMethod, ref string locRecordTestGuideline, OleDbDataReader accessReader, List<object> recordValues, bool recordhierarchy, int narmsExcludeFieldNumber, int narmsGenusFieldNumber, int narmsSpeciesFieldNumber, string parse, SQLiteCommand sqliteInsertCmd, long rowNumber = -1)
        {
            // Nothing to read: a blank line with no split fields and no database row returns
            // before any state changes, including the reset of the previous specimen and isolate
            // below.
            if (string.IsNullOrWhiteSpace(dddd) && (localvalue == null || localvalue.Length == 1) && accessReader == null && recordValues == null)
            {
                return;
            }

            // The last specimen and isolate are forgotten while the file's first isolate is still
            // open, so a new file does not match the last specimen or isolate of the previous one.
            if (firstIsolate)
            {
                s_previousSpecimen = string.Empty;
                s_previousIsolate = string.Empty;
            }
            // A null parse is treated as empty, so it reads from the database row like any other
            // unlisted value.
            switch (parse ?? "")
            {
                case "DELIMITED":
                    {
                        int fieldCount = 0;
                        // The delimiter comes from the import configuration. fieldCount is not
                        // used afterwards; the number of fields is taken from localvalue.Length
                        // below.
                        Misc.ParseDelimitedLine(dddd, Globals.BaclinkConfig.ImportFile.FieldDelimiter, checkquotes, ref fieldCount, ref localvalue, 0, true);
                        break;
                    }

                case "FIXED":
                    {
                        ParseFixedColumns(dddd, ref localvalue);
                        break;
                    }

                default:
                    {
                        // With no reader, recordValues supplies the row. A null or DBNull value
                        // leaves its slot null rather than an empty string.
                        if (accessReader is null)
                        {
                            localvalue = new string[recordValues.Count + 1];

                            {
                                object thisValue;
                                var loopTo = (recordValues.Count - 1);
                                for (int i = 0; i <= loopTo; i++)
                                {
                                    thisValue = recordValues[i];
                                    if (!(thisValue is null || ReferenceEquals(thisValue, DBNull.Value)))
                                    {
                                        // A DateTime value is written as yyyyMMdd, eight digits
                                        // with no separators; any other value becomes its trimmed
                                        // text.
                                        if (thisValue.GetType() == typeof(DateTime))
                                        {
                                            var thisDate = NullSafeDate(thisValue);
                                            localvalue[i + 1] = (thisDate).ToString("yyyyMMdd");
                                        }
                                        else
                                        {
                                            localvalue[i + 1] = thisValue.ToString().Trim();
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // The array is one longer than the column count, so the column at
                            // position i lands at i + 1.
                            localvalue = new string[accessReader.FieldCount + 1];

                            {
                                var loopTo2 = accessReader.FieldCount - 1;
                                for (int i = 0; i <= loopTo2; i++)
                                {
                                    if (accessReader.GetFieldType(i) == typeof(DateTime))
                                    {
                                        // A result equal to DateTime.MinValue is written as an
                                        // empty string instead of being formatted; other dates use
                                        // DateFormatStrings.YearMonthDayFormat.
                                        var thisDate = NullSafeDate(accessReader[i]);
                                        if (DateTime.Compare(thisDate, DateTime.MinValue) != 0)
                                        {
                                            localvalue[i + 1] = thisDate.ToString(DateFormatStrings.YearMonthDayFormat);
                                        }
                                        else
                                        {
                                            localvalue[i + 1] = string.Empty;
                                        }
                                    }
                                    else if ((accessReader.GetName(i) ?? "") == (DatabaseHelper.RowIndexColumnName ?? "") && (accessReader.GetFieldType(i) == typeof(int) || accessReader.GetFieldType(i) == typeof(long) || accessReader.GetFieldType(i) == typeof(double)))
                                    {
                                        // offset lookup index by 1 due to localValue starting at 1
                                        var val = accessReader[i];
                                        // The row index column is recognised by RowIndexColumnName
                                        // together with a numeric type. It keeps its slot null
                                        // when the value is DBNull and otherwise gets
                                        // invariant-culture text; continue moves to the next
                                        // column once the slot is filled.
                                        if (val is DBNull)
                                            continue;

                                        var typ = accessReader.GetFieldType(i);
                                        if (typ == typeof(int))
                                        {
                                            localvalue[i + 1] = NullSafeInt(val, -1).ToInvariant();
                                            continue;
                                        }
                                        else if (typ == typeof(long))
                                        {
                                            localvalue[i + 1] = (NullSafeLong(val)).ToInvariant();
                                            continue;
                                        }
                                        else if (typ == typeof(double))
                                        {
                                            localvalue[i + 1] = NullSafeDouble(val).ToInvariant();
                                            continue;
                                        }
                                    }
                                    else if (accessReader.GetFieldType(i) == typeof(string))
                                    {
                                        // String columns are trimmed. Values that reach the last
                                        // branch below are not trimmed.
                                        localvalue[i + 1] = NullSafeString(accessReader[i]).Trim();
                                    }
                                    else
                                    {
                                        // For other column types, DBNull leaves the slot null;
                                        // int, long and double are written with ToInvariant;
                                        // anything else uses its own ToString.
                                        object val = accessReader[i];
                                        if (!(val is DBNull))
                                        {
                                            var typ = accessReader.GetFieldType(i);
                                            if (typ == typeof(int))
                                            {
                                                localvalue[i + 1] = (NullSafeInt(val, -1)).ToInvariant();
                                            }
                                            else if (typ == typeof(long))
                                            {
                                                localvalue[i + 1] = (NullSafeLong(val)).ToInvariant();
                                            }
                                            else if (typ == typeof(double))
                                            {
                                                localvalue[i + 1] = NullSafeDouble(val).ToInvariant();
                                            }
                                            else
                                            {
                                                localvalue[i + 1] = val.ToString();
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        break;
                    }
            }

            // Length minus one is the field count, because index 0 is unused, so a record with one
            // field or none stops here. Example: a line split into a single field gives Length 2,
            // and 2 - 1 = 1 returns. An Osiris line needs at least localvalue[1] and
            // localvalue[2].
            if (localvalue.Length - 1 <= 1)
            {
                return;
            }

            // These formats are handed to ProcessNonHierarchicalRecord and go no further here. The
            // cases below handle formats whose records come in patient, specimen and isolate
            // levels.
            if (s_standardProcessingFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat))
            {
                ProcessNonHierarchicalRecord(ref localvalue, ref localvalue0, ref localdrugcount, locRecordTestMethod, locRecordTestGuideline, recordhierarchy, ref firstIsolate, newSpecimen, newPatient, narmsGenusFieldNumber, narmsExcludeFieldNumber, narmsSpeciesFieldNumber, ref cancelConversion, sqliteInsertCmd);
                return;
            }

            switch (Globals.BaclinkConfig.ImportFile.FileFormat ?? "")
            {
                // An Osiris record is a name-value pair. localvalue[1] holds a table name and a
                // field name joined by a dot, in English or French, and localvalue[2] holds the
                // value. Names not listed fall through the switch and are ignored.
                case var @case when @case == (BacLinkInputFileFormats.Osiris ?? ""):
                    {
                        var fieldname = localvalue[1] ?? "";
                        switch (fieldname)
                        {
                            case "Patient.Name":
                            case "Patient.Nom":
                                {
                                    // The check runs before the name is stored, so an isolate
                                    // still open is written with the previous patient's values.
                                    // This case leaves firstIsolate as it is, so a patient line
                                    // alone never closes anything.
                                    CheckProcessIsolate(recordhierarchy, firstIsolate, ref newPatient, ref newSpecimen, ref localdrugcount, ref locRecordTestMethod, ref locRecordTestGuideline, ref cancelConversion, sqliteInsertCmd, PatientLevel, previousLevelInHierarchy);
                                    previousLevelInHierarchy = PatientLevel;
                                    Globals.BacLinkFields[Globals.FieldNumber.LastName].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Patient.Code":
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Patient.Date of Birth":
                            case "Patient.Date de naissance":
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.DateOfBirth].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Patient.First":
                            case "Patient.Prénom":
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.FirstName].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Patient.Sex":
                            case "Patient.Sexe":
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.Sex].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Ward Stay.Ward":
                            case "Séjour clinique.Service clinique":
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.Location].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Isolated Microorganism.Microorganism":
                            case "Germe isolé.Germe":
                                {
                                    // The level is recorded after the check, so the next organism
                                    // line compares 3 with 3 and closes this isolate.
                                    CheckProcessIsolate(recordhierarchy, firstIsolate, ref newPatient, ref newSpecimen, ref localdrugcount, ref locRecordTestMethod, ref locRecordTestGuideline, ref cancelConversion, sqliteInsertCmd, IsolateLevel, previousLevelInHierarchy);
                                    previousLevelInHierarchy = IsolateLevel;
                                    firstIsolate = false;
                                    // The organism is stored after the check, so it belongs to the
                                    // new isolate and not to the one just written.
                                    Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Antibiotic Result.Antibiotic":
                            case "Résultats des mesures.Antibiotique":
                                {
                                    // Strict less-than leaves room for the increment. With an
                                    // upper bound of 3 and a count of 2, the count becomes 3 and
                                    // slot 3 is written. At a count of 3 the drug line is skipped,
                                    // and the diameter and RIS lines that follow still write to
                                    // slot 3.
                                    if (localdrugcount < Information.UBound(s_importAntibioticResults, 1))
                                    {
                                        localdrugcount = localdrugcount + 1;
                                        s_importAntibioticResults[localdrugcount].ResultDrugCode = localvalue[2];
                                    }

                                    break;
                                }

                            case "Antibiotic Result.Diameter":
                            case "Résultats des mesures.Diamètre":
                                {
                                    // Diameter and RIS lines fill the slot of the most recent
                                    // antibiotic line and mark it as a disk result; they use <=
                                    // because they add no slot. Before an isolate's first
                                    // antibiotic line the count is 0, so they go to slot 0, which
                                    // the export loop in ImportProcessIsolate never reads because
                                    // it starts at 1.
                                    if (localdrugcount <= Information.UBound(s_importAntibioticResults, 1))
                                    {
                                        s_importAntibioticResults[localdrugcount].ResultTestResult = localvalue[2];
                                        s_importAntibioticResults[localdrugcount].ResultTestMethod = ((int)MethodTypes.Disk).ToString();
                                    }

                                    break;
                                }

                            case "Antibiotic Result.Raw RIS":
                            case "Résultats des mesures.RIS brut":
                                {
                                    if (localdrugcount <= Information.UBound(s_importAntibioticResults, 1))
                                    {
                                        s_importAntibioticResults[localdrugcount].ResultTestQualResult = localvalue[2];
                                        s_importAntibioticResults[localdrugcount].ResultTestMethod = ((int)MethodTypes.Disk).ToString();
                                    }

                                    break;
                                }

                            case "Exam.Code":
                            case "Analyse.Code":
                                {
                                    // An exam code line opens a specimen at level 2. After a
                                    // patient line (level 1) it closes nothing; after an isolate
                                    // (level 3) it closes that isolate. It also clears
                                    // firstIsolate, so later lines at the same level or above can
                                    // close isolates.
                                    CheckProcessIsolate(recordhierarchy, firstIsolate, ref newPatient, ref newSpecimen, ref localdrugcount, ref locRecordTestMethod, ref locRecordTestGuideline, ref cancelConversion, sqliteInsertCmd, SpecimenLevel, previousLevelInHierarchy);
                                    previousLevelInHierarchy = SpecimenLevel;
                                    firstIsolate = false;
                                    Globals.BacLinkFields[Globals.FieldNumber.SpecimenNumber].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Exam.Sample Date":
                            case "Analyse.Date du prélèvement":
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            case "Exam.Sample Type":
                            case "Analyse.Prélèvement":
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.SpecimenType].ImportField.CurrentLocalValue = localvalue[2];
                                    break;
                                }

                            // recognised fields that are not imported
                            case "Exam.Exam Date":
                            case "Analyse.Date d'analyse\":":
                            case "Result.AST":
                            case "Résultat.Antibiogramme":
                            case "Result.Comment":
                            case "Résultat.Commentaires":
                            case "Result.Clinician Comments":
                            case "Résultat.Commentaires pour le clinicien":
                            case "Result.Validation Comments":
                            case "Résultat.Commentaires pour le laboratoire":
                            case "Antibiotic Result.Expert RIS":
                            case "Résultats des mesures.RIS expertisé":
                            case "Antibiotic Result.Expert Comments":
                            case "Résultats des mesures.Commentaires du système expert":
                            case "Plate Image.System ID":
                                {
                                    break;
                                }
                        }

                        break;
                    }

                // Fields of a Sensititre record are split again on ^ into parts, whose components
                // also start at index 1. parts is reused for every split, so each read of parts
                // must come straight after the split it belongs to.
                case var case20 when case20 == (BacLinkInputFileFormats.SensititreInterface ?? ""):
                    {
                        var parts = new string[51];
                        int partCount;
                        // The last character of the first field is the record type: P patient,
                        // O specimen or order, C comment, R result. H (header) and L (terminator)
                        // records carry nothing that is mapped.
                        var recordAISR = Strings.Right(localvalue[1], 1);
                        switch (recordAISR ?? "")
                        {
                            case "P":
                                {
                                    // As in the other formats, the check runs before the patient
                                    // values are stored, so the isolate it closes is written with
                                    // the previous patient.
                                    CheckProcessIsolate(recordhierarchy, firstIsolate, ref newPatient, ref newSpecimen, ref localdrugcount, ref locRecordTestMethod, ref locRecordTestGuideline, ref cancelConversion, sqliteInsertCmd, PatientLevel, previousLevelInHierarchy);
                                    previousLevelInHierarchy = PatientLevel;
                                    // The patient number is field 3. Field 6 holds the name as
                                    // components: last name first, first name second.
                                    Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.CurrentLocalValue = localvalue[3];
                                    partCount = 0;
                                    ParseDelimitedLine(localvalue[6], "^", checkquotes, ref partCount, ref parts, 0, true);
                                    Globals.BacLinkFields[Globals.FieldNumber.LastName].ImportField.CurrentLocalValue = parts[1];
                                    Globals.BacLinkFields[Globals.FieldNumber.FirstName].ImportField.CurrentLocalValue = parts[2];
                                    Globals.BacLinkFields[Globals.FieldNumber.DateOfBirth].ImportField.CurrentLocalValue = localvalue[8];
                                    Globals.BacLinkFields[Globals.FieldNumber.Sex].ImportField.CurrentLocalValue = localvalue[9];
                                    break;
                                }

                            case "H":
                            case "L":
                                {
                                    break;
                                }

                            case "O":
                                {
                                    // A record whose third field repeats the last one adds to
                                    // the open isolate.
                                    if ((s_previousSpecimen ?? "") != (localvalue[3] ?? ""))
                                    {
                                        // A new specimen closes the isolate gathered under the
                                        // previous one. The level becomes 2 and firstIsolate is
                                        // cleared, so the next new O record (2 <= 2) closes this
                                        // one.
                                        CheckProcessIsolate(recordhierarchy, firstIsolate, ref newPatient, ref newSpecimen, ref localdrugcount, ref locRecordTestMethod, ref locRecordTestGuideline, ref cancelConversion, sqliteInsertCmd, SpecimenLevel, previousLevelInHierarchy);
                                        previousLevelInHierarchy = SpecimenLevel;
                                        firstIsolate = false;
                                        // All of field 3, components included, is kept and
                                        // compared, while only component 1 becomes the specimen
                                        // number.
                                        s_previousSpecimen = localvalue[3];
                                        partCount = 0;
                                        ParseDelimitedLine(s_previousSpecimen, "^", checkquotes, ref partCount, ref parts, 0, true);
                                        Globals.BacLinkFields[Globals.FieldNumber.SpecimenNumber].ImportField.CurrentLocalValue = parts[1];
                                        string tmpValue0;
                                        if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.SensititreInterface ?? ""))
                                        {
                                            partCount = 0;
                                            ParseDelimitedLine(localvalue[5], "^", checkquotes, ref partCount, ref parts, 0, true);
                                            tmpValue0 = parts[7];
                                        }
                                        else
                                        {
                                            tmpValue0 = localvalue[8];
                                        }

                                        // Strings.Left keeps at most the first eight characters;
                                        // shorter text comes back whole.
                                        Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.CurrentLocalValue = Strings.Left(tmpValue0, 8);
                                        partCount = 0;
                                        ParseDelimitedLine(localvalue[16], "^", checkquotes, ref partCount, ref parts, 0, true);
                                        Globals.BacLinkFields[Globals.FieldNumber.SpecimenType].ImportField.CurrentLocalValue = parts[1];
                                        if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.SensititreInterface ?? ""))
                                        {
                                            Globals.BacLinkFields[Globals.FieldNumber.SpecimenTypeOriginal].ImportField.CurrentLocalValue = parts[1];
                                        }

                                        partCount = 0;
                                        ParseDelimitedLine(localvalue[28], "^", checkquotes, ref partCount, ref parts, 0, true);
                                        // Location and department are component 1 of fields 28 and
                                        // 30.
                                        Globals.BacLinkFields[Globals.FieldNumber.Location].ImportField.CurrentLocalValue = parts[1];
                                        partCount = 0;
                                        ParseDelimitedLine(localvalue[30], "^", checkquotes, ref partCount, ref parts, 0, true);
                                        Globals.BacLinkFields[Globals.FieldNumber.Department].ImportField.CurrentLocalValue = parts[1];
                                    }

                                    break;
                                }

                            case "C":
                                {
                                    // Component 1 of the comment's field 4 names its kind.
                                    // PRELIMID takes the organism from component 3 at once.
                                    // FINALID does so only when component 2 is not blank, so a
                                    // later final identification replaces a preliminary one, while
                                    // an empty final one leaves it unchanged.
                                    if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.SensititreInterface ?? ""))
                                    {
                                        partCount = 0;
                                        ParseDelimitedLine(localvalue[4], "^", checkquotes, ref partCount, ref parts, 0, true);
                                        switch (parts[1] ?? "")
                                        {
                                            case "PRELIMID":
                                                {
                                                    Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.CurrentLocalValue = parts[3];
                                                    Globals.BacLinkFields[Globals.FieldNumber.OrganismOriginal].ImportField.CurrentLocalValue = parts[3];
                                                    break;
                                                }

                                            case "FINALID":
                                                {
                                                    if (!string.IsNullOrEmpty(Strings.Trim(parts[2])))
                                                    {
                                                        Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.CurrentLocalValue = parts[3];
                                                        Globals.BacLinkFields[Globals.FieldNumber.OrganismOriginal].ImportField.CurrentLocalValue = parts[3];
                                                    }

                                                    break;
                                                }
                                        }
                                    }

                                    break;
                                }

                            case "R":
                                {
                                    // Result records never call CheckProcessIsolate. Their results
                                    // join the isolate opened by the last new O record and are
                                    // written when the next P or new O record arrives: O leaves
                                    // the level at 2, so a new O compares 2 with 2 and a P
                                    // compares 1 with 2, and both close it.
                                    partCount = 0;
                                    ParseDelimitedLine(localvalue[3], "^", checkquotes, ref partCount, ref parts, 0, true);
                                    if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.SensititreInterface ?? ""))
                                    {
                                        // An MIC result takes its drug code from component 5 of
                                        // field 3 and its value from component 1 of field 4. A
                                        // beta-lactamase result is recognised by component 4 being
                                        // BETA, which is also stored as the drug code, and its
                                        // value is component 2 of field 4. Any other result record
                                        // adds nothing. Each needs a free slot, counted as for the
                                        // Osiris antibiotic line.
                                        if (Strings.Left(parts[7], 3) == "MIC" && localdrugcount < Information.UBound(s_importAntibioticResults, 1))
                                        {
                                            localdrugcount = localdrugcount + 1;
                                            s_importAntibioticResults[localdrugcount].ResultDrugCode = parts[5];
                                            partCount = 0;
                                            ParseDelimitedLine(localvalue[4], "^", checkquotes, ref partCount, ref parts, 0, true);
                                            s_importAntibioticResults[localdrugcount].ResultTestResult = parts[1];
                                            s_importAntibioticResults[localdrugcount].ResultTestMethod = ((int)MethodTypes.MIC).ToString();
                                        }
                                        else if (parts[4] == "BETA" && localdrugcount < Information.UBound(s_importAntibioticResults, 1))
                                        {
                                            localdrugcount = localdrugcount + 1;
                                            s_importAntibioticResults[localdrugcount].ResultDrugCode = parts[4];
                                            partCount = 0;
                                            ParseDelimitedLine(localvalue[4], "^", checkquotes, ref partCount, ref parts, 0, true);
                                            s_importAntibioticResults[localdrugcount].ResultTestResult = parts[2];
                                            s_importAntibioticResults[localdrugcount].ResultTestMethod = ((int)MethodTypes.BetaLactamase).ToString();
                                        }
                                    }

                                    break;
                                }
                        }

                        break;
                    }

                case var case26 when case26 == (BacLinkInputFileFormats.MicroscanInterface ?? ""):
                    {
                        // The MicroScan record type is the third character of field 1; Mid counts
                        // from 1.
                        switch (Strings.Mid(localvalue[1], 3, 1) ?? "")
                        {
                            case "P":
                                {
                                    CheckProcessIsolate(recordhierarchy, firstIsolate, ref newPatient, ref newSpecimen, ref localdrugcount, ref locRecordTestMethod, ref locRecordTestGuideline, ref cancelConversion, sqliteInsertCmd, PatientLevel, previousLevelInHierarchy);
                                    previousLevelInHierarchy = PatientLevel;
                                    // Patient values come from fixed field positions: Animal is
                                    // field 13, location field 15 and department field 17.
                                    Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.CurrentLocalValue = localvalue[3];
                                    Globals.BacLinkFields[Globals.FieldNumber.LastName].ImportField.CurrentLocalValue = localvalue[4];
                                    Globals.BacLinkFields[Globals.FieldNumber.FirstName].ImportField.CurrentLocalValue = localvalue[5];
                                    Globals.BacLinkFields[Globals.FieldNumber.DateOfBirth].ImportField.CurrentLocalValue = localvalue[6];
                                    Globals.BacLinkFields[Globals.FieldNumber.Animal].ImportField.CurrentLocalValue = localvalue[13];
                                    Globals.BacLinkFields[Globals.FieldNumber.Sex].ImportField.CurrentLocalValue = localvalue[7];
                                    Globals.BacLinkFields[Globals.FieldNumber.Location].ImportField.CurrentLocalValue = localvalue[15];
                                    Globals.BacLinkFields[Globals.FieldNumber.Department].ImportField.CurrentLocalValue = localvalue[17];
                                    break;
                                }

                            case "B":
                                {
                                    // A B record opens a specimen at level 2. It closes an open
                                    // isolate when it follows R or M records (level 3), but not
                                    // directly after its patient record. It does not clear
                                    // firstIsolate, so B records before the file's first R record
                                    // close nothing.
                                    CheckProcessIsolate(recordhierarchy, firstIsolate, ref newPatient, ref newSpecimen, ref localdrugcount, ref locRecordTestMethod, ref locRecordTestGuideline, ref cancelConversion, sqliteInsertCmd, SpecimenLevel, previousLevelInHierarchy);
                                    previousLevelInHierarchy = SpecimenLevel;
                                    Globals.BacLinkFields[Globals.FieldNumber.SpecimenNumber].ImportField.CurrentLocalValue = localvalue[3];
                                    Globals.BacLinkFields[Globals.FieldNumber.SpecimenType].ImportField.CurrentLocalValue = localvalue[8];
                                    Globals.BacLinkFields[Globals.FieldNumber.SpecimenTypeOriginal].ImportField.CurrentLocalValue = localvalue[8];
                                    // Location is taken from field 21 only when that field has
                                    // text; otherwise Location is left as it was.
                                    if (!string.IsNullOrEmpty(localvalue[21]))
                                    {
                                        Globals.BacLinkFields[Globals.FieldNumber.Location].ImportField.CurrentLocalValue = localvalue[21];
                                    }

                                    // no specimen type but urine flagged: use urine as specimen type
                                    if (localvalue[9] == "Y" && string.IsNullOrEmpty(localvalue[8]))
                                    {
                                        Globals.BacLinkFields[Globals.FieldNumber.SpecimenType].ImportField.CurrentLocalValue = "URINE";
                                    }

                                    Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.CurrentLocalValue = localvalue[10];
                                    // Field 20 is used only while Location is still empty after
                                    // the steps above.
                                    if (string.IsNullOrEmpty(Globals.BacLinkFields[Globals.FieldNumber.Location].ImportField.CurrentLocalValue))
                                    {
                                        Globals.BacLinkFields[Globals.FieldNumber.Location].ImportField.CurrentLocalValue = localvalue[20];
                                    }

                                    break;
                                }

                            case "F":
                                {
                                    // do nothing
                                    break;
                                }

                            case "R":
                                {
                                    // An R record for another isolate closes the isolate gathered
                                    // before it; one for the same isolate adds to it.
                                    if ((localvalue[3] ?? "") != (s_previousIsolate ?? ""))
                                    {
                                        // Level 3 after level 3 closes the isolate gathered under
                                        // the previous R record. After a B record (level 2), the
                                        // first R record closes nothing.
                                        CheckProcessIsolate(recordhierarchy, firstIsolate, ref newPatient, ref newSpecimen, ref localdrugcount, ref locRecordTestMethod, ref locRecordTestGuideline, ref cancelConversion, sqliteInsertCmd, IsolateLevel, previousLevelInHierarchy);
                                        previousLevelInHierarchy = IsolateLevel;
                                        firstIsolate = false;
                                        s_previousIsolate = localvalue[3];
                                    }

                                    // Organism and BetaLactamase are overwritten by every R
                                    // record, including those for the same isolate, so the last
                                    // one wins.
                                    Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.CurrentLocalValue = localvalue[13];
                                    Globals.BacLinkFields[Globals.FieldNumber.BetaLactamase].ImportField.CurrentLocalValue = localvalue[15];
                                    var stVal = localvalue[17];
                                    var gmVal = localvalue[19];
                                    // Fields 17 and 19 are stored as results under the drug codes
                                    // StS and GmS, but only when they hold R or S; any other
                                    // value, blank included, is skipped. These slots get no
                                    // ResultTestMethod here.
                                    switch (stVal ?? "")
                                    {
                                        case "R":
                                        case "S":
                                            {
                                                if (localdrugcount < Information.UBound(s_importAntibioticResults, 1))
                                                {
                                                    localdrugcount = localdrugcount + 1;
                                                    s_importAntibioticResults[localdrugcount].ResultDrugCode = "StS";
                                                    s_importAntibioticResults[localdrugcount].ResultTestResult = stVal;
                                                }

                                                break;
                                            }
                                    }

                                    switch (gmVal ?? "")
                                    {
                                        case "R":
                                        case "S":
                                            {
                                                if (localdrugcount < Information.UBound(s_importAntibioticResults, 1))
                                                {
                                                    localdrugcount = localdrugcount + 1;
                                                    s_importAntibioticResults[localdrugcount].ResultDrugCode = "GmS";
                                                    s_importAntibioticResults[localdrugcount].ResultTestResult = gmVal;
                                                }

                                                break;
                                            }
                                    }

                                    break;
                                }

                            case "M":
                                {
                                    // The switch reads the value already copied into the slot and
                                    // rewrites it there: N/R becomes empty and EBL becomes R.
                                    // Every M slot is then marked MIC, and the drug code is
                                    // upper-cased.
                                    if (localdrugcount < Information.UBound(s_importAntibioticResults, 1))
                                    {
                                        localdrugcount = localdrugcount + 1;
                                        s_importAntibioticResults[localdrugcount].ResultDrugCode = Strings.UCase(localvalue[3]);
                                        s_importAntibioticResults[localdrugcount].ResultTestResult = localvalue[5];
                                        switch (s_importAntibioticResults[localdrugcount].ResultTestResult ?? "")
                                        {
                                            case "N/R":
                                                {
                                                    s_importAntibioticResults[localdrugcount].ResultTestResult = string.Empty;
                                                    break;
                                                }

                                            case "EBL":
                                                {
                                                    s_importAntibioticResults[localdrugcount].ResultTestResult = "R";
                                                    break;
                                                }
                                        }

                                        s_importAntibioticResults[localdrugcount].ResultTestMethod = ((int)MethodTypes.MIC).ToString();
                                    }

                                    // A result belongs to the isolate level, so the next
                                    // patient, specimen or isolate record closes the isolate.
                                    previousLevelInHierarchy = IsolateLevel;
                                    break;
                                }
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Writes the gathered isolate. localValue is filled by ProcessLocalValues, then the import
        /// criteria are checked and each antibiotic slot is mapped to an export field. One SQLite
        /// row is saved per ^-separated organism. ImportInitIsolate runs whether or not the
        /// criteria passed. On an exception the system error handler gets a copy of
        /// cancelConversion, so a cancel it sets reaches the caller only through
        /// Globals.UserCancelConversion.
        /// </summary>
        private static void ImportProcessIsolate(ref bool ifNewPatient, ref bool ifNewSpecimen, bool cancelConversion, SQLiteCommand sqliteInsertCmd)
        {
            try
            {
                int idx;
                var checkFilterCriteria = true;
                var localValue = string.Empty;
                var exportFieldNumber = 0;
                var tmpExportField = string.Empty;
                ProcessLocalValues(ref localValue);
                string[] orgValue;
                string[] antimicrobial;
                // An isolate the criteria leave out is not written.
                CheckTextAndDateCriteria(s_importCriteria, Globals.BaclinkConfig.ExportFile.FilterOrCriteria, Globals.BacLinkFields, ref checkFilterCriteria, s_ageStartValue, s_ageEndValue);
                if (checkFilterCriteria)
                {
                    // Slot 0 is skipped. Slots are visited up to the array's last index, not only
                    // up to the number of results gathered.
                    var loopTo = s_importAntibioticResults.Length - 1;
                    for (idx = 1; idx <= loopTo; idx++)
                    {
                        GetAntibioticExportField(ref tmpExportField, ref exportFieldNumber, idx);
                        GetAntibioticExportResult(tmpExportField, exportFieldNumber, idx);
                    }

                    orgValue = new string[1];

                    antimicrobial = new string[1];
                    var organismText = Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.CurrentCalnevioText;
                    var loop = 0;
                    // The organism text and localValue are both split on ^ into 1-based arrays. A
                    // split that leaves an array at length 1 is replaced by a single empty entry,
                    // so the loop below still saves one row.
                    ParseDelimitedLine(organismText, "^", false, ref loop, ref orgValue, 0, true);
                    var loop2 = 0;
                    ParseDelimitedLine(localValue, "^", false, ref loop2, ref antimicrobial, 0, true);
                    if (orgValue.Length == 1)
                    {
                        orgValue = new string[2];
                        orgValue[1] = string.Empty;
                    }

                    if (antimicrobial.Length == 1)
                    {
                        antimicrobial = new string[2];
                        antimicrobial[1] = string.Empty;
                    }

                    var loopTo1 = orgValue.Length - 1;
                    // Each organism component is paired with the antimicrobial entry at the same
                    // index, so antimicrobial needs at least as many entries as orgValue. Example:
                    // organism text A^B gives orgValue length 3 and two saved rows, and Organism
                    // holds B afterwards.
                    for (idx = 1; idx <= loopTo1; idx++)
                    {
                        Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.CurrentCalnevioText = orgValue[idx];
                        Globals.BacLinkFields[Globals.FieldNumber.OrganismType].ImportField.CurrentCalnevioText = antimicrobial[idx];
                        SaveIsolateSQLite(sqliteInsertCmd);
                    }
                }

                ImportInitIsolate(ref ifNewPatient, ref ifNewSpecimen);
            }
            catch (Exception ex)
            {
                MainModule.SystemErrorHandler(ex, "ImportProcessIsolate", ModuleName, true, ref cancelConversion);
                Globals.UserCancelConversion = cancelConversion;
            }
        }

        /// <summary>
        /// With recordhierarchy false, every call writes the isolate, sets the caller's newPatient
        /// and newSpecimen to true and passes them on. In the hierarchical branch
        /// ImportProcessIsolate gets two fresh false flags, so the caller's flags are not changed.
        /// cancelConversion is passed on by value, so a failure inside does not update it.
        /// </summary>
        private static void CheckProcessIsolate(bool recordhierarchy, bool firstIsolate, ref bool newPatient, ref bool newSpecimen, ref int localdrugcount, ref int locRecordTestMethod, ref string locRecordTestGuideline, ref bool cancelConversion, SQLiteCommand sqliteInsertCmd, int localvalueLevelInHierarchy = 0, int previousLevelInHierarchy = 0)
        {
            // handles BacLink flow through arbitary levels and determines when current isolate can be exported (i.e. closed off)
            var isCulture = false;
            var isolateNewPatient = false;
            var isolateNewSpecimen = false;
            // The isolate gathered so far is closed only by a record at its level or above (a
            // patient, specimen or isolate record after isolate data, a patient record after a
            // specimen record), not by the specimen and isolate records that follow their patient.
            // Callers that give no levels (0 and 0) close it whenever it is not the first isolate.
            if (recordhierarchy)
            {
                // && binds before ||, so the test reads (level <= previous and not firstIsolate)
                // or isCulture. Trace with firstIsolate cleared: specimen after patient, 2 <= 1,
                // no; isolate after specimen, 3 <= 2, no; a second isolate, 3 <= 3, closes the
                // first.
                if (localvalueLevelInHierarchy <= previousLevelInHierarchy && !firstIsolate || isCulture)
                {
                    ImportProcessIsolate(ref isolateNewPatient, ref isolateNewSpecimen, cancelConversion, sqliteInsertCmd);
                    // After a write the counters restart: the next antibiotic goes to slot 1, the
                    // test method returns to -1 and the guideline to empty.
                    localdrugcount = 0;
                    locRecordTestMethod = -1;
                    locRecordTestGuideline = string.Empty;
                }
            }
            else
            {
                // non hierarchical formats
                newPatient = true;
                newSpecimen = true;
                ImportProcessIsolate(ref newPatient, ref newSpecimen, cancelConversion, sqliteInsertCmd);
                // Only the drug count restarts in this branch; the test method and guideline are
                // left as the caller had them.
                localdrugcount = 0;
            }
        }
    }
}
