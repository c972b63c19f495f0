/*
 * Loads a delimited dictionary text file into an array of DictionaryInfoEntry records and can
 * guess which delimiter such a file uses. The header line is parsed first, and FindCodeFields
 * records in theDictionary which column holds each kind of value. Each data line is then split,
 * its columns are picked out by those stored column numbers, and the code is normalised according
 * to the dictionary's field name (ward, specimen type, antibiotic or organism). Entries are
 * collected after a dummy record at index 0, so loaded codes start at 1. A line that throws is
 * reported through ConversionMessage and skipped.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTecResources = TorroTec.TorroTec_Resources.Resources;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        // Revised to calculate dictionary codes more explicitly
        private static void ImportTextDictionary(ref string[] theDictionaryHeaders, ref DictionaryInfoEntry[] theDictionaryCodes, ref DictionaryInfo theDictionary,
            CodeListDictionaryConfiguration.FormModes theCodeListOrDictionary, int numcodesmax, int calnevioCodeSize, ref string calnevioCode, string dictionaryDelimiter,
            ref bool badDictionary, bool ifValidDictionaryCheck, bool ifUpdateDictionary)
        {
            // These working values are declared once for the whole file. The department, specimen,
            // potency and organism type values are cleared at the start of each row, while the
            // others only change when a row supplies that column.
            string allowedOrganismString = string.Empty;
            int k;
            string[] calnevioCodesArray, calnevioCodeIndividualArray;
            string[] organismCodesArray;
            string organismFlag = string.Empty;
            string drugPrefix = string.Empty;
            int n;
            int recordElements = 0;
            int dictFieldCount = 0;
            string textLine;
            string localCode = string.Empty, locationType = string.Empty, institutionCode = string.Empty, fullText = string.Empty, departmentCode = string.Empty, specimenNumber = string.Empty, diskPotency = string.Empty, organismType = string.Empty;
            long lineCounter = 0L;
            // The path is the folder and file name joined directly, so DictFilePath must already
            // end with a separator. The file is decoded with the configured dictionary code page.
            using (StreamReader dictionaryStream = new StreamReader(theDictionary.DictFilePath + theDictionary.DictFileName, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage)))
            {
                // An empty file returns at once and leaves every ref output as the caller passed
                // it.
                if (dictionaryStream.EndOfStream)
                    return;
                textLine = dictionaryStream.ReadLine();
                lineCounter += 1L;
                // The header row fills theDictionaryHeaders and sets dictFieldCount, which later
                // serves as the expected column count for data rows.
                Misc.ParseDelimitedLine(textLine, dictionaryDelimiter, true, ref dictFieldCount, ref theDictionaryHeaders, 0, true);
                // FindCodeFields sets the DictFieldNum* column positions used below and may flag
                // the file as bad. Both badDictionary and ifUpdateDictionary are passed on by ref.
                FindCodeFields(theDictionaryHeaders, ref theDictionary, theCodeListOrDictionary, dictFieldCount, ref badDictionary, ref ifUpdateDictionary);
                theDictionary.DictNumFields = dictFieldCount;
                // A validity check stops here, once the header has been examined and before any
                // data row is read.
                if (ifValidDictionaryCheck)
                    return;
                if (badDictionary)
                {
                    // A bad dictionary returns a one-slot array, so callers still receive an array
                    // but no codes.
                    theDictionaryCodes = new DictionaryInfoEntry[1];
                    return;
                }

                // Only organisms need a list of allowed codes
                if ((theDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                {
                    // Organism rows later look up their type in this string. A 3-letter code abc
                    // with type x adds the text ^abcx, and only organisms whose status is "C" are
                    // included. The loop starts at 1 because slot 0 of the global organism array
                    // is not used.
                    allowedOrganismString = string.Empty;
                    // Save list of allowed organism codes
                    for (k = 1; k <= Information.UBound(Globals.CalnevioOrganisms, 1); k++)
                    {
                        ref var calnevioOrganism = ref Globals.CalnevioOrganisms[k];
                        if (calnevioOrganism.CalnevioOrganismStatus == "C")
                        {
                            allowedOrganismString = allowedOrganismString + "^" + calnevioOrganism.CalnevioOrganismCode + calnevioOrganism.CalnevioOrganismType;
                        }
                    }
                }

                // One-element arrays are placeholders that the parser refills by ref for each row.
                calnevioCodesArray = new string[1];
                calnevioCodeIndividualArray = new string[1];
                // Start the dictionary list with a dummy record at position 0
                var dictionaryListPass1 = new List<DictionaryInfoEntry>(1);
                var firstRecord = new DictionaryInfoEntry { };
                dictionaryListPass1.Add(firstRecord);
                while (!dictionaryStream.EndOfStream)
                {
                    // lineCounter counts every physical line, including the header and blank
                    // lines, so the reported line number matches the file.
                    textLine = dictionaryStream.ReadLine();
                    lineCounter += 1L;
                    try
                    {
                        {
                            if (!string.IsNullOrWhiteSpace(textLine)) // ***SKIP BLANK LINES***
                            {
                                // Separate out the individual column fields
                                Misc.ParseDelimitedLine(textLine, dictionaryDelimiter, true, ref recordElements, ref calnevioCodesArray, dictFieldCount, true);
                                if (theDictionary.DictFieldNumLocalCode > 0 // ***LOCALCODE***
                                                                              & theDictionary.DictFieldNumLocalCode <= Information.UBound(calnevioCodesArray, 1))
                                    localCode = calnevioCodesArray[theDictionary.DictFieldNumLocalCode].Trim();

                                if ((theDictionary.DictFieldName ?? "") != (CommonFields.Microbiology.Organism ?? ""))
                                {
                                    if (theDictionary.DictFieldNumCalnevioCode > 0 // ***WHONETCODE***
                                                                                   & theDictionary.DictFieldNumCalnevioCode <= Information.UBound(calnevioCodesArray, 1))
                                    {
                                        // calnevioCode is a ref parameter, so the caller can see
                                        // the value left by the last row. If the row lacks this
                                        // column, the previous row's value is kept.
                                        calnevioCode = calnevioCodesArray[theDictionary.DictFieldNumCalnevioCode];
                                        if ((calnevioCode ?? "") != (CodeListConstants.IgnoredCode ?? ""))
                                            calnevioCode = Strings.Trim(Strings.Left(calnevioCode, calnevioCodeSize)); // Keep first part in case it's a dictionary, and only cut off now, so that any ignored codes are still caught
                                    }
                                }
                                else // ' Organisms
                                if (theDictionary.DictFieldNumCalnevioCode > 0 // ***ORGANISM***
                                                                               & theDictionary.DictFieldNumCalnevioCode <= Information.UBound(calnevioCodesArray, 1))
                                {
                                    if (Strings.InStr(calnevioCodesArray[theDictionary.DictFieldNumCalnevioCode], "^", CompareMethod.Binary) == 0)
                                    {
                                        // A single organism cell is cut to calnevioCodeSize, which
                                        // drops a trailing flag letter. For example, with size 3
                                        // the cell abcx becomes abc.
                                        calnevioCode = Strings.Trim(Strings.Left(calnevioCodesArray[theDictionary.DictFieldNumCalnevioCode], calnevioCodeSize)); // Erase flag char, if any
                                    }
                                    else
                                    {
                                        // Multiple organisms
                                        {
                                            // A cell holding several organisms separated by ^ is
                                            // split, each part is cut to calnevioCodeSize, and the
                                            // parts are joined again. With size 3, abcx^defy
                                            // becomes abc^def.
                                            Misc.ParseDelimitedLine(calnevioCodesArray[theDictionary.DictFieldNumCalnevioCode], "^", true, ref recordElements, ref calnevioCodeIndividualArray, 0, true); // Separate out the individual orgs
                                            calnevioCode = string.Empty;
                                            for (k = 1; k <= Information.UBound(calnevioCodeIndividualArray, 1); k++)
                                                calnevioCode = calnevioCode + Strings.Trim(Strings.Left(calnevioCodeIndividualArray[k], calnevioCodeSize)) + "^"; // Keep only individual codes, removing flag letters
                                            // Removes the ^ added after the last part.
                                            calnevioCode = Strings.Left(calnevioCode, Strings.Len(calnevioCode) - 1); // Clip last delimiter
                                        }
                                    }
                                }

                                if (theDictionary.DictFieldNumDescription > 0 // ***DESCRIPTION***
                                                                                & theDictionary.DictFieldNumDescription <= Information.UBound(calnevioCodesArray, 1))
                                    fullText = Strings.Trim(calnevioCodesArray[theDictionary.DictFieldNumDescription]);

                                // These four values are reset for every row, so a row of another
                                // field type never inherits them.
                                departmentCode = string.Empty;
                                specimenNumber = string.Empty;
                                diskPotency = string.Empty;
                                organismType = string.Empty;
                                // Ward columns are cut to the database lengths of the matching
                                // export fields.
                                if ((theDictionary.DictFieldName ?? "") == (CommonFields.Location.Ward ?? ""))
                                {
                                    if (theDictionary.DictFieldNumCalnevioDepartmentCode > 0 // ***DEPARTMENTCODE***
                                                                                             & theDictionary.DictFieldNumCalnevioDepartmentCode <= Information.UBound(calnevioCodesArray, 1))
                                        departmentCode = Strings.Left(calnevioCodesArray[theDictionary.DictFieldNumCalnevioDepartmentCode], Globals.BacLinkFields[Globals.FieldNumber.Department].ExportField.dbLength);

                                    if (theDictionary.DictFieldNumCalnevioInstitutionCode > 0 // ***INSTITUTIONCODE***
                                                                                              & theDictionary.DictFieldNumCalnevioInstitutionCode <= Information.UBound(calnevioCodesArray, 1))
                                        institutionCode = Strings.Left(calnevioCodesArray[theDictionary.DictFieldNumCalnevioInstitutionCode], Globals.BacLinkFields[Globals.FieldNumber.Institution].ExportField.dbLength);

                                    if (theDictionary.DictFieldNumCalnevioLocationType > 0 // ***LOCATIONTYPE***
                                                                                           & theDictionary.DictFieldNumCalnevioLocationType <= Information.UBound(calnevioCodesArray, 1))
                                        locationType = Strings.Left(calnevioCodesArray[theDictionary.DictFieldNumCalnevioLocationType], Globals.BacLinkFields[Globals.FieldNumber.LocationType].ExportField.dbLength);
                                }
                                else if ((theDictionary.DictFieldName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""))
                                {
                                    if (theDictionary.DictFieldNumCalnevioSpecimenTypeNumber > 0 // ***SPECIMENTYPENUMBER***
                                                                                                 & theDictionary.DictFieldNumCalnevioSpecimenTypeNumber <= Information.UBound(calnevioCodesArray, 1))
                                    {
                                        string specimenCell = calnevioCodesArray[theDictionary.DictFieldNumCalnevioSpecimenTypeNumber];
                                        // Val takes the leading number of the cell, so 12abc gives
                                        // 12. The IsNumeric test lets a literal zero through as 0,
                                        // while a cell with no leading number leaves
                                        // specimenNumber empty.
                                        if (Conversion.Val(specimenCell) != 0.0 || Information.IsNumeric(specimenCell))
                                            specimenNumber = Conversion.Val(specimenCell).ToString();
                                    }
                                    // An empty number, or one above 999, falls back to "90", so
                                    // the list lookup below always has a key.
                                    if (string.IsNullOrWhiteSpace(specimenNumber) || Conversion.Val(specimenNumber) > 999.0)
                                        specimenNumber = "90";
                                    var calnevioCodeFound = false;
                                    // The list for this specimen number holds positions in
                                    // CalnevioSpecimens. If the row's code is one of the specimens
                                    // at those positions, it is kept.
                                    foreach (int z in Globals.SpecimenTypeNumberListPositions[Conversions.ToInteger(specimenNumber)])
                                    {
                                        if ((Globals.CalnevioSpecimens[z].SpecimenCode ?? "") == (calnevioCode ?? ""))
                                        {
                                            calnevioCodeFound = true;
                                            break;
                                        }
                                    }
                                    if (!calnevioCodeFound)
                                    {
                                        // Otherwise the code of the first primary specimen in that
                                        // list replaces it. If that list has no primary specimen,
                                        // the code stays unchanged.
                                        foreach (int z in Globals.SpecimenTypeNumberListPositions[Conversions.ToInteger(specimenNumber)])
                                        {
                                            if (Globals.CalnevioSpecimens[z].Primary)
                                            {
                                                calnevioCode = Globals.CalnevioSpecimens[z].SpecimenCode;
                                                break;
                                            }
                                        }
                                    }
                                }
                                else if ((theDictionary.DictFieldName ?? "") == "ANTIBIOTIC")
                                {
                                    {
                                        // The potency is read from the code as already cut to
                                        // calnevioCodeSize. For the code GEN10, the potency is 10
                                        // and the prefix is GEN1, which falls to the default case
                                        // and gives GEN.
                                        diskPotency = Strings.Mid(calnevioCode, 4);
                                        drugPrefix = Strings.UCase(Strings.Left(calnevioCode, 4));
                                        switch (drugPrefix ?? "")
                                        {
                                            // The prefixes INDU and CARB map to fixed codes, BETA
                                            // and ESBL keep their four-letter upper-case prefix,
                                            // and every other prefix is reduced to its first three
                                            // upper-case characters.
                                            case "INDU":
                                                {
                                                    calnevioCode = "INDUC_CLI";
                                                    break;
                                                }

                                            case "CARB":
                                                {
                                                    calnevioCode = "CARBAPENEM";
                                                    break;
                                                }

                                            case "BETA":
                                                {
                                                    calnevioCode = drugPrefix;
                                                    break;
                                                }

                                            case "ESBL":
                                                {
                                                    calnevioCode = drugPrefix;
                                                    break;
                                                }

                                            default:
                                                {
                                                    calnevioCode = Strings.Left(drugPrefix, 3);
                                                    break;
                                                }
                                        }
                                    }
                                }
                                else if ((theDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                {
                                    // Build the validated organism codes and types lists
                                    organismCodesArray = new string[1];
                                    organismType = string.Empty;
                                    if (theDictionary.DictFieldNumCalnevioOrganismFlag > 0 // ***ORGANISMFLAG***
                                                                                           & theDictionary.DictFieldNumCalnevioOrganismFlag <= Information.UBound(calnevioCodesArray, 1))
                                        organismFlag = Strings.UCase(calnevioCodesArray[theDictionary.DictFieldNumCalnevioOrganismFlag]);

                                    int organismElements = 0;
                                    // The organism code, which may be a single code, is split on ^
                                    // into a 1-based array.
                                    Misc.ParseDelimitedLine(calnevioCode, "^", false, ref organismElements, ref organismCodesArray, 0, true); // Separate out the individual orgs (possibly one)
                                    if (Information.UBound(organismCodesArray, 1) == 0)
                                    {
                                        // When nothing was parsed, a single empty element lets the
                                        // loop run once. Empty elements are skipped, so
                                        // organismType stays empty.
                                        organismCodesArray = new string[2];
                                        organismCodesArray[1] = string.Empty;
                                    }
                                    for (k = 1; k <= Information.UBound(organismCodesArray, 1); k++)
                                    {
                                        // InStr returns the position of ^ followed by the code, or
                                        // 0 when it is absent. Adding 1 makes n point at the
                                        // code's first letter, so n equal to 1 means not found.
                                        // Mid at n+3 reads the type letter that follows a 3-letter
                                        // code. For example, in ^abcx^defy the code def is found
                                        // at 6, n is 7, and position 10 holds y.
                                        n = Strings.InStr(allowedOrganismString, "^" + organismCodesArray[k], CompareMethod.Binary) + 1;
                                        if (n != 1 && !string.IsNullOrEmpty(organismCodesArray[k])) // Check if organism is bacterium or non-bacterium from list of all codes
                                            organismType = organismType + Strings.Mid(allowedOrganismString, n + 3, 1) + "^"; // Build list of types
                                    }
                                    if (!string.IsNullOrEmpty(organismType))
                                        organismType = Strings.Left(organismType, Strings.Len(organismType) - 1); // Clip last delimiter
                                }

                                // Every entry gets the code, local code and description. The
                                // switch below adds only the fields that belong to this
                                // dictionary's field name, and other field names get nothing more.
                                DictionaryInfoEntry calnevioCodeInfo = new DictionaryInfoEntry
                                {
                                    DictCalnevioCode = calnevioCode,
                                    DictLocalCode = localCode,
                                    DictFullText = fullText
                                };
                                switch (theDictionary.DictFieldName ?? "")
                                {
                                    case "ANTIBIOTIC":
                                        {
                                            calnevioCodeInfo.DictCalnevioDiskPotency = diskPotency;
                                            break;
                                        }

                                    case var @case when @case == (CommonFields.Location.Ward ?? ""):
                                        {
                                            calnevioCodeInfo.DictCalnevioDepartmentCode = departmentCode;
                                            calnevioCodeInfo.DictCalnevioInstitutionCode = institutionCode;
                                            calnevioCodeInfo.DictCalnevioLocationType = locationType;
                                            break;
                                        }

                                    case var case1 when case1 == (CommonFields.Microbiology.Organism ?? ""):
                                        {
                                            calnevioCodeInfo.DictCalnevioOrganismType = organismType;
                                            calnevioCodeInfo.DictCalnevioOrganismFlags = organismFlag;
                                            break;
                                        }

                                    case var case2 when case2 == (CommonFields.Specimen.SpecimenType ?? ""):
                                        {
                                            calnevioCodeInfo.DictCalnevioSpecimenNumber = specimenNumber;
                                            break;
                                        }
                                }
                                // Only non-blank rows that parse without an exception are added.
                                dictionaryListPass1.Add(calnevioCodeInfo);
                            }

                            // Limit the number of codes loaded
                            if (numcodesmax > 0 & dictionaryListPass1.Count - 1 >= numcodesmax)
                            {
                                break;
                            }
                        }
                    }

                    catch
                    {
                        // An exception on any row reports the file name and line number and moves
                        // on to the next line, without adding an entry for that row.
                        ConversionMessage?.Invoke(TorroTecResources.InvalidRecord + "\t" + theDictionary.DictFileName + "\t" + TorroTecResources.Line + " " + Conversions.ToString(lineCounter));
                    }
                }

                // Finalize dictionary list
                theDictionaryCodes = dictionaryListPass1.ToArray();
                // Clear the list of allowed organisms
                if ((theDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                {
                    allowedOrganismString = string.Empty; // Clear string of allowed organism
                }
            }
        }

        /// <summary>
        /// Reads only the first line, using the same code page as the import. It returns a comma
        /// when commas outnumber tabs and a tab otherwise. A tie, including an empty file, gives a
        /// tab, so A,B then a tab then C yields a tab.
        /// </summary>
        private static string GuessDictionaryDelimiter(string dictionaryFile)
        {
            using var sr = new StreamReader(dictionaryFile, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
            string firstLine = sr.ReadLine() ?? string.Empty;
            int commaCount = firstLine.Count(c => c == ',');
            int tabCount = firstLine.Count(c => c == "\t".First());
            return commaCount > tabCount ? "," : "\t";
        }
    }
}
