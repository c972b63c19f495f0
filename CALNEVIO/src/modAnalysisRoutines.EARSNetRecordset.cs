/*
 * Turns a query result of isolate rows into one CSV export for EARS-Net, CAESAR or PAHO ReLAVRA.
 * SaveRecordset first picks the header layout from the format and the lab's country. It then
 * builds three lookups over Globals.s_labDrugs: the extra disk tests per guideline and drug, a
 * grouping that folds the disk, MIC and third-method tests of one drug under one head entry, and
 * the drug code of each head. It also records which optional columns the query returned. For each
 * row it reads and recodes the isolate fields, and redoes the organism lookup and the current drug
 * list only when the organism code changes. It then interprets each head drug's test results
 * through the expert rules and hands every line to PrintAntibioticRecordToFile. State carried from
 * row to row includes the organism data, genusSpecies, the specimen cache and
 * Globals.s_analysisCurrentLabDrugs, whose entries are overwritten with each row's results.
 */
using AMR_Engine;
using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data.SQLite;
using System.Diagnostics;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class EARSNetRoutines
        {
            /// <summary>
            /// Writes one CSV line per isolate and reported antibiotic to outputFile, in the
            /// EARS-Net, CAESAR or PAHO ReLAVRA layout. For CAESAR countries and ReLAVRA it can
            /// also write one beta-lactamase line per isolate. It returns true whenever it
            /// finishes, and the rows written are passed to PrintAnalysisFinalTotals. The reader
            /// must already be positioned before its first row, and its column names are only read
            /// once.
            /// </summary>
            public static bool SaveRecordset(SQLiteDataReader reader, string outputFile, string exportFormat, string earsNetCaesarDataSource, bool hashSpecimenNumber,
                                 DateTime whoReportingPeriodStartDate, DateTime whoReportingPeriodEndDate)
            {
                // Only used to invent a patient id when a row has neither a patient id nor a
                // specimen number. It is unseeded, so the invented ids differ from run to run.
                var random = new Random();
                long totalSaved = 0;
                // Shared by the grouping loop and the per-drug loop. In both it holds the test
                // method slot: 0 for disk, 1 for MIC and 2 for the third method.
                int n;
                // Declared outside the row loop, so it keeps the pathogen code of the last
                // organism looked up. Later rows of the same organism reuse it without a new
                // lookup.
                string genusSpecies = string.Empty;
                string drugCode = string.Empty;
                string earssResult_Carbapenemases = string.Empty;
                string protocolVersion = string.Empty;
                string laboratory = string.Empty;
                string patientID = string.Empty;
                string specNum = string.Empty;
                string organism = string.Empty;
                // Starts empty, so the first row with a non-empty organism code triggers the
                // organism lookup. A first row with an empty code does not, and currentOrganism
                // then keeps its initialised state.
                string lastOrganism = string.Empty;
                string aCQresult_ESBL = string.Empty;
                string testStandard = string.Empty;
                string dateofspecimen = string.Empty;
                string department = string.Empty;
                string population = string.Empty;
                string origin = string.Empty;
                // The raw mecA result. Its mapped value goes to cec_mecA, just as the raw PBP2a
                // result in pbp2a goes to cec_PBP2a.
                string mrsa = string.Empty;
                string serotype = string.Empty;
                string pbp2a = string.Empty;
                // Kept per row so that, for S. aureus, an empty oxacillin MIC result can be filled
                // from it later.
                string oxaSCREEN = string.Empty;
                string cec_PBP2a = string.Empty;
                string cec_mecA = string.Empty;
                string unit = string.Empty;
                string admittedToThisHospitalFromDT = string.Empty;
                string comp_MIC = string.Empty;
                string TestVal_MIC = string.Empty;
                string sIR_Value_MIC = string.Empty;
                string comp_Zone = string.Empty;
                string TestVal_Zone = string.Empty;
                string sIR_Value_Zone = string.Empty;
                string age = string.Empty;
                string sex = string.Empty;
                string patSex = string.Empty;
                string numericSpecimenCode = string.Empty;
                string sPECIMEN = string.Empty;
                // applicableExpertRules is replaced for each test result before the expert rules
                // are looked up. The flags array is passed along unchanged to every lookup.
                int[] applicableExpertRules = Array.Empty<int>();
                bool[] excludeRunningRulesforKeyNumericOutputFields = Array.Empty<bool>();
                // Both are set up by Initialize before first use. thisRule is then handed by
                // reference to every expert rule lookup, and currentOrganism is initialised again
                // whenever the organism code changes.
                ExpertRule thisRule = default;
                thisRule.Initialize();
                TorroTec.Organism currentOrganism = default;
                currentOrganism.Initialize();
                // Maps a numeric specimen code to the English code written in ReLAVRA lines, so
                // each distinct code is looked up in the specimen list once per export. The empty
                // code gets its own entry too.
                var earsNetSpecimenRelavraCache = new Dictionary<string, string>();

                // Fixed values written on every line. systemID and surveyType appear only in
                // EARS-Net and CAESAR lines. newUpd appears in all three layouts, and PAHO puts it
                // in its Status column.
                string systemID = "AMRTEST";
                string surveyType = "AMR";
                string newUpd = "NEW/UPDATE";
                // The lab's own country code. It decides CAESAR membership, fills the PAHO Country
                // column and is part of the key for the specimen number hash.
                string labCountryCode = Globals.Laboratory.CountryCode;
                bool isoLookupFlag = true;
                // The two-letter code goes into the EARS-Net and CAESAR country column and the
                // start of each record id. The flag is passed by reference, and its value is not
                // read afterwards.
                string countryCode = modLang.GetIsoCountryCode2Letter(Globals.Laboratory.CountryCode, ref isoLookupFlag);
                // The two-letter ISO code for Greece is swapped for "EL" in the exported country
                // code. labCountryCode keeps the lab's own code.
                if (countryCode == "GR")
                {
                    countryCode = "EL";
                }

                // Both stay false for PAHO ReLAVRA. ReLAVRA rows therefore take the non-CAESAR
                // unit and origin mapping but get the non-EARS-Net codes, such as "UNK" for
                // unknown sex, age or unit and "O" for other.
                bool earsNetCountry = false;
                bool caesarCountry = false;

                // Opened with append set to false, so an existing file is overwritten. The writer
                // is closed at the end of the block, before the totals are printed.
                using (var fs = new StreamWriter(outputFile, false))
                {
                    string[] strFields = null;
                    if (exportFormat == TorroTec.DataFileFormats.EARSNetCAESAR)
                    {
                        // Countries in the CAESAR list use the CAESAR v3 headers. All other
                        // countries use EARS-Net v4. Only one of the two flags is ever set.
                        if (!modDatabaseTools.CaesarCountries.Contains(labCountryCode))
                        {
                            earsNetCountry = true;
                        }
                        else
                        {
                            caesarCountry = true;
                        }

                        if (earsNetCountry)
                        {
                            strFields = ExportFields.EARSNet_Headers_v4;
                        }
                        else
                        {
                            strFields = ExportFields.CAESAR_Headers_v3;
                            // Only the CAESAR layout carries a record type version. For EARS-Net
                            // countries protocolVersion stays empty and is never written.
                            protocolVersion = "3";
                        }
                    }
                    else if (exportFormat == TorroTec.DataFileFormats.PAHO_ReLAVRA)
                    {
                        strFields = ExportFields.PAHO_Headers;
                        // The ReLAVRA version goes into the first column, RecordTypeVersion, of
                        // every ReLAVRA line.
                        protocolVersion = "2";
                    }

                    // If exportFormat is neither EARS-Net/CAESAR nor ReLAVRA, strFields stays null
                    // and string.Join throws.
                    string fields = string.Join(",", strFields);
                    // The header line is written before any row is read, so a query with no rows
                    // still gives a file that holds just the header.
                    fs.WriteLine(fields);

                    // Define field presence arrays and drug information arrays
                    int fieldFlagCount = 25;
                    // Slots 1 to 25 are used, so the size is fieldFlagCount + 1. A new flag above
                    // 25 needs a bigger array.
                    bool[] isFieldPresent = new bool[fieldFlagCount + 1];
                    // isOtherFieldPresent marks a second-choice column for the same slot number.
                    // It is read when the first column is missing, or for slots 2, 5 and 20 also
                    // when that column's value is empty. The pairs are: slot 2 HOSP_CODE after
                    // EARSS_HOSP, slot 3 the hidden origin after EARSS_ORIG, slot 5 the mecA PCR
                    // field after EARSS_MECA, and slot 20 PBP2A_AGGL after EARSS_PBP2.
                    bool[] isOtherFieldPresent = new bool[fieldFlagCount + 1];
                    // These arrays are sized to s_labDrugs.Length, so index k lines up with a lab
                    // drug number and slot 0 goes unused.
                    string[] haveDrugColumn = new string[Globals.s_labDrugs.Length - 1 + 1];
                    // Marks each lab drug that is folded under another drug's entry. Such drugs
                    // get no line of their own in the drug loop.
                    bool[] referencedDrug = new bool[Globals.s_labDrugs.Length - 1 + 1];
                    // comboDrug[d, m] holds, for head drug d, the s_labDrugs index of its test
                    // with method m (0 disk, 1 MIC, 2 third method), or 0 when that method has no
                    // test. Index 0 is never a real drug, so 0 can stand for none.
                    int[,] comboDrug = new int[Globals.s_labDrugs.Length - 1 + 1, 3];

                    // Build index of Guideline->Drug->Index of the rest of Globals.s_labDrugs
                    Dictionary<string, Dictionary<string, List<int>>> guidelineIndex = new Dictionary<string, Dictionary<string, List<int>>>();
                    // Index 0 of s_labDrugs is skipped, as it is in every loop below. Only disk
                    // tests are indexed, grouped by guideline and drug code, so extra disks for
                    // one drug can be found later.
                    for (int drugIndex = 1, loopTo = Globals.s_labDrugs.Length - 1; drugIndex <= loopTo; drugIndex++)
                    {
                        TorroTec.Drug theDrug = Globals.s_labDrugs[drugIndex];
                        if (theDrug.TestMethod == TorroTec.Drug.TestCodes.Disk)
                        {
                            // The inner dictionary for a guideline is created the first time a
                            // disk test of that guideline appears. For example, disk tests of CAZ
                            // at indexes 5 and 9 under one guideline end up as
                            // guidelineIndex[guideline]["CAZ"] = [5, 9].
                            if (guidelineIndex.ContainsKey(theDrug.DrugGuideline))
                            {
                                if (guidelineIndex[theDrug.DrugGuideline].ContainsKey(theDrug.DrugCode))
                                {
                                    guidelineIndex[theDrug.DrugGuideline][theDrug.DrugCode].Add(drugIndex);
                                }
                                else
                                {
                                    guidelineIndex[theDrug.DrugGuideline].Add(theDrug.DrugCode, new List<int> { drugIndex });
                                }
                            }
                            else
                            {
                                var newDrug = new Dictionary<string, List<int>> { { theDrug.DrugCode, new List<int> { drugIndex } } };
                                guidelineIndex.Add(theDrug.DrugGuideline, newDrug);
                            }
                        }
                    }

                    // Build drug combination array for each guideline, enter 0 for drug-method combination that doesn't exist for current guideline
                    for (n = 0; n <= 2; n++)
                    {
                        for (int drugIndex = 1; drugIndex <= Globals.s_labDrugs.Length - 1; drugIndex++)
                        {
                            // The loop counter is cast to the test method type, so each pass only
                            // handles tests whose method value equals n.
                            if (Globals.s_labDrugs[drugIndex].TestMethod == (TorroTec.Drug.TestCodes)n)
                            {
                                // Drugs already folded under an earlier head are not made heads
                                // themselves.
                                if (!referencedDrug[drugIndex])
                                {
                                    // A reference into the array avoids copying the drug entry.
                                    // The code below only reads through it.
                                    ref TorroTec.Drug drug = ref Globals.s_labDrugs[drugIndex];
                                    // The head is entered under its own method slot, so the drug
                                    // loop reads its result the same way it reads a partner's.
                                    comboDrug[drugIndex, (int)drug.TestMethod] = drugIndex;
                                    haveDrugColumn[drugIndex] = drug.DrugCode;

                                    for (int otherIndex = 1; otherIndex <= Globals.s_labDrugs.Length - 1; otherIndex++)
                                    {
                                        if (drugIndex != otherIndex)
                                        {
                                            // Tests belong together only when both the drug code
                                            // and the guideline match. The same drug under two
                                            // guidelines gives two separate heads.
                                            if (drug.DrugCode == Globals.s_labDrugs[otherIndex].DrugCode)
                                            {
                                                if (drug.DrugGuideline == Globals.s_labDrugs[otherIndex].DrugGuideline)
                                                {
                                                    if (Globals.s_labDrugs[otherIndex].TestMethod != TorroTec.Drug.TestCodes.Disk)
                                                    {
                                                        comboDrug[drugIndex, (int)Globals.s_labDrugs[otherIndex].TestMethod] = otherIndex;
                                                        referencedDrug[otherIndex] = true;
                                                    }
                                                    else if (drug.TestMethod == TorroTec.Drug.TestCodes.Disk)
                                                    {
                                                        referencedDrug[otherIndex] = true;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // Determine which fields contain data
                    bool infectionOriginField = false, fungalTest_FungalIdentificationMethod = false, fungalTest_FungalIdentificationSoftwareVersion = false, fungalTest_FungalGeneForIdentification = false, fungalTest_FungalSusceptibilityTestMethod = false, patientID_DateOfBirth = false, location_Ward = false, isolateNumberField = false, targeted_NarrowSpectrum_Extended_or_Integrons = false;

                    // This checks once which columns the query returned. Inside the loop, only
                    // columns found here are read, because reading a missing column name from the
                    // reader would throw.
                    for (int fieldIndex = 0, loopTo8 = reader.FieldCount - 1; fieldIndex <= loopTo8; fieldIndex++)
                    {
                        // Column names are uppercased invariantly before matching, so the literal
                        // names match in any casing, while the CommonFields constants are compared
                        // with the uppercased text as they stand. Slots set here: 2 EARSS_HOSP, 3
                        // EARSS_ORIG, 5 EARSS_MECA, 7 admission date, 8 ESBL, 9 laboratory, 11
                        // patient id, 12 age, 13 specimen number, 14 organism, 15 department, 16
                        // specimen date, 17 numeric specimen type, 18 sex, 19 beta-lactamase, 20
                        // EARSS_PBP2, 21 serotype, 22 OXA_SCREEN, 23 institution, 24 ward type, 25
                        // carbapenem resistance.
                        switch ((reader.GetName(fieldIndex) ?? "").ToUpperInvariant() ?? "")
                        {
                            case "EARSS_CURR":
                                isFieldPresent[1] = true;
                                break;
                            case "EARSS_HOSP":
                                isFieldPresent[2] = true;
                                break;
                            case "EARSS_ORIG":
                                isFieldPresent[3] = true;
                                break;
                            case "EARSS_DIAG":
                                isFieldPresent[4] = true;
                                break;
                            case "EARSS_MECA":
                                isFieldPresent[5] = true;
                                break;
                            case "EARSS_COND":
                                isFieldPresent[6] = true;
                                break;
                            case "EARSS_PBP2":
                                isFieldPresent[20] = true;
                                break;
                            case "OXA_SCREEN":
                                isFieldPresent[22] = true;
                                break;
                            case "DATE_CURR":
                                isOtherFieldPresent[1] = true;
                                break;
                            case "HOSP_CODE":
                                isOtherFieldPresent[2] = true;
                                break;
                            case "DIAGNOSIS":
                                isOtherFieldPresent[4] = true;
                                break;
                            case "PBP2A_AGGL":
                                isOtherFieldPresent[20] = true;
                                break;
                            case "SITE_INF":
                                isOtherFieldPresent[6] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Hidden.Laboratory ?? ""):
                                isFieldPresent[9] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Hidden.Country_A ?? ""):
                                isFieldPresent[10] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Origin.PatientID ?? ""):
                                isFieldPresent[11] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Origin.Age ?? ""):
                                isFieldPresent[12] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Origin.DateOfBirth ?? ""):
                                // Columns that are read only for ReLAVRA, or only to work out the
                                // age, get named flags instead of slots. These are the date of
                                // birth, ward, isolate number, inducible clindamycin, infection
                                // origin and the four fungal fields.
                                patientID_DateOfBirth = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Location.Ward ?? ""):
                                location_Ward = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Hidden.IsolateNumber ?? ""):
                                isolateNumberField = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Specimen.SpecimenNumber ?? ""):
                                isFieldPresent[13] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Microbiology.Organism ?? ""):
                                isFieldPresent[14] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Location.Department ?? ""):
                                isFieldPresent[15] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Specimen.SpecimenDate ?? ""):
                                isFieldPresent[16] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
                                isFieldPresent[17] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Origin.Sex ?? ""):
                                isFieldPresent[18] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Microbiology.BetaLactamase ?? ""):
                                isFieldPresent[19] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Location.DateOfAdmission ?? ""):
                                isFieldPresent[7] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Microbiology.ESBL ?? ""):
                                isFieldPresent[8] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Microbiology.InducibleClindamycinResistance ?? ""):
                                targeted_NarrowSpectrum_Extended_or_Integrons = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Microbiology.Serotype ?? ""):
                                isFieldPresent[21] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Location.Institution ?? ""):
                                isFieldPresent[23] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Location.WardType ?? ""):
                                isFieldPresent[24] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Microbiology.CarbapenemResistance ?? ""):
                                isFieldPresent[25] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Hidden.Origin ?? ""):
                                isOtherFieldPresent[3] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Microbiology.MecA_PCR ?? ""):
                                isOtherFieldPresent[5] = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Location.InfectionOrigin ?? ""):
                                infectionOriginField = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalIdentificationMethod ?? ""):
                                fungalTest_FungalIdentificationMethod = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalIdentificationSoftwareVersion ?? ""):
                                fungalTest_FungalIdentificationSoftwareVersion = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalGeneForIdentification ?? ""):
                                fungalTest_FungalGeneForIdentification = true;
                                break;
                            case var fieldName when fieldName == (TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalSusceptibilityTestMethod ?? ""):
                                fungalTest_FungalSusceptibilityTestMethod = true;
                                break;
                        }
                    }

                    // Output data
                    DateTime testDate = default;
                    // Receives the parsed zone diameter from TryToInvariantInt for each disk
                    // result. Its value is only read right after a successful parse.
                    int zoneDiameter = 0;
                    // Each row is one isolate and can give many lines: one per reported drug and
                    // disk test, plus the optional beta-lactamase line.
                    while (reader.Read())
                    {
                        // Select laboratory number
                        if (isFieldPresent[9])
                        {
                            // When the laboratory column exists, its trimmed value is used even if
                            // it is empty. The configured lab code is used only when the column is
                            // missing.
                            laboratory = reader[TorroTec.CommonFields.Hidden.Laboratory].NullSafeString().Trim();
                        }
                        else
                        {
                            laboratory = Globals.Laboratory.LaboratoryCode;
                        }

                        // Select EARSS patient ID
                        if (isFieldPresent[11])
                        {
                            patientID = reader[TorroTec.CommonFields.Origin.PatientID].NullSafeString().Trim();
                        }
                        else
                        {
                            patientID = string.Empty;
                        }

                        // Select specimen number
                        if (isFieldPresent[13])
                        {
                            // The trimmed specimen number becomes the isolate id (hashed when
                            // requested) and is also part of the fallback patient id.
                            specNum = reader[TorroTec.CommonFields.Specimen.SpecimenNumber].NullSafeString().Trim();
                        }
                        else
                        {
                            specNum = string.Empty;
                        }

                        // Select organism
                        if (isFieldPresent[14])
                        {
                            // The organism code is trimmed but kept in the case the database
                            // holds. Later checks such as organism == "sau" use this text, while
                            // the pathogen switch below lowercases currentOrganism.Code.
                            organism = reader[TorroTec.CommonFields.Microbiology.Organism].NullSafeString().Trim();
                        }
                        else
                        {
                            organism = string.Empty;
                        }

                        // Find ORGANISM GROUP if organism changes
                        if ((organism ?? "") != (lastOrganism ?? ""))
                        {
                            // Clearing first means no genus or type of the previous organism
                            // survives when the new code is not found.
                            currentOrganism.Initialize();
                            currentOrganism.Code = organism;
                            // MatchOrganism fills in the rest of currentOrganism, such as the
                            // genus code and type string, from the current organisms table.
                            TorroTec.CodeLookup.MatchOrganism(ref currentOrganism, Globals.s_currentOrganismsTable);

                            // Get applicable drugs for the organism
                            List<AMR_Engine.Breakpoint> applicableBreakpoints = modDatabaseTools.ResetCurrentDrugs(currentOrganism, Globals.s_labDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig);

                            // Process exceptions
                            modDatabaseTools.ExceptionLoop(currentOrganism, Globals.s_labDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_configFileSpeciesSpecificBreakpoints, ref Globals.s_analysisCurrentDrugAdditionalBreakpoints, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig, applicableBreakpoints);

                            // Lowercasing lets "ECO" and "eco" both map to ESCCOL. Codes that are
                            // not listed fall through to the genus checks.
                            switch (currentOrganism.Code.NullSafeLowerInvariant() ?? "")
                            {
                                case "sau":
                                    {
                                        genusSpecies = EARSNetOrganisms.Staph_aureus;
                                        break;
                                    }

                                case "spn":
                                    {
                                        genusSpecies = EARSNetOrganisms.Strep_pneumoniae;
                                        break;
                                    }

                                case "efa":
                                    {
                                        genusSpecies = EARSNetOrganisms.Ent_faecalis;
                                        break;
                                    }

                                case "efm":
                                    {
                                        genusSpecies = EARSNetOrganisms.Ent_faecium;
                                        break;
                                    }

                                case "eco":
                                    {
                                        genusSpecies = EARSNetOrganisms.Esch_coli;
                                        break;
                                    }

                                case "kpn":
                                    {
                                        genusSpecies = EARSNetOrganisms.Kleb_pneumoniae;
                                        break;
                                    }

                                case "pae":
                                    {
                                        genusSpecies = EARSNetOrganisms.Pseud_aeruginosa;
                                        break;
                                    }

                                default:
                                    {
                                        // The genus code is compared as it stands, with no change
                                        // of case.
                                        switch (currentOrganism.GenusCode ?? "")
                                        {
                                            case "AC-":
                                                {
                                                    genusSpecies = EARSNetOrganisms.AcinetobacterSpecies;
                                                    break;
                                                }

                                            case "SAL":
                                                {
                                                    // SALSPP is not a key of the EARS-Net drug table, so
                                                    // for EARS-Net countries every drug line of these
                                                    // isolates is dropped. CAESAR countries still export
                                                    // them.
                                                    genusSpecies = "SALSPP";
                                                    break;
                                                }
                                            case "CAN":
                                                {
                                                    // Any other format leaves Candida isolates with an
                                                    // empty genusSpecies. Their EARS-Net lines are then
                                                    // dropped, and CAESAR lines carry an empty organism
                                                    // column.
                                                    if (exportFormat == TorroTec.DataFileFormats.GLASS_Fungi)
                                                    {
                                                        genusSpecies = WHO_BloodCultureOrganisms.CandidaSpecies;
                                                    }
                                                    else
                                                    {
                                                        genusSpecies = string.Empty;
                                                    }

                                                    break;
                                                }

                                            default:
                                                {
                                                    // An empty genusSpecies fails the EARS-Net protocol
                                                    // check for every drug and leaves the organism
                                                    // column blank in CAESAR lines. ReLAVRA lines are
                                                    // unaffected, because they write the lab organism
                                                    // code instead.
                                                    genusSpecies = string.Empty;
                                                    break;
                                                }
                                        }
                                        break;
                                    }
                            }
                        }

                        lastOrganism = organism;
                        // ReLAVRA skips isolates outside its protocol. This happens after
                        // lastOrganism is updated, so the cached organism data still matches the
                        // current row.
                        if ((exportFormat == TorroTec.DataFileFormats.PAHO_ReLAVRA) && !EARSNetIsolateRestrictions.IsolateInPahoReLAVRAProtocol(currentOrganism))
                            continue;

                        // Select age
                        age = string.Empty;
                        if (isFieldPresent[12])
                        {
                            // The age is read as stored, without trimming, and is recoded below.
                            age = reader[TorroTec.CommonFields.Origin.Age].NullSafeString();
                        }

                        // Select sex
                        if (isFieldPresent[18])
                        {
                            sex = reader[TorroTec.CommonFields.Origin.Sex].NullSafeString();
                        }
                        else
                        {
                            sex = string.Empty;
                        }

                        // Only lowercase "m" and "f" are recognised. Any other value, including
                        // uppercase letters, goes to the default branch.
                        switch (sex ?? "")
                        {
                            case "m":
                                {
                                    patSex = "M";
                                    break;
                                }

                            case "f":
                                {
                                    patSex = "F";
                                    break;
                                }

                            // EARS-Net countries leave an unknown sex blank, while CAESAR and
                            // ReLAVRA lines get "UNK".
                            default:
                                {
                                    if (earsNetCountry)
                                    {
                                        patSex = string.Empty;
                                    }
                                    else
                                    {
                                        patSex = "UNK";
                                    }

                                    break;
                                }
                        }

                        // Select date
                        if (isFieldPresent[16])
                        {
                            // NullSafeSQLiteDate is treated here as giving DateTime.MinValue when
                            // there is no date, so MinValue means no date.
                            testDate = reader[TorroTec.CommonFields.Specimen.SpecimenDate].NullSafeSQLiteDate();
                            if (testDate == DateTime.MinValue)
                            {
                                dateofspecimen = string.Empty;
                            }
                            else
                            {
                                // Month and day are padded to two digits, so March 5 2023 becomes
                                // "2023-03-05".
                                dateofspecimen = testDate.Year + "-" + Strings.Right("00" + testDate.Month, 2) + "-" + Strings.Right("00" + testDate.Day, 2);
                            }
                        }
                        else
                        {
                            dateofspecimen = string.Empty;
                        }
                        // Reset on every row, so a date of birth or derived age from the previous
                        // isolate is never reused.
                        string birthDateStr = string.Empty;
                        string ageFromBirthDateStr = string.Empty;
                        if (patientID_DateOfBirth)
                        {
                            DateTime selectedBirthDate = reader[TorroTec.CommonFields.Origin.DateOfBirth].NullSafeSQLiteDate();
                            // The derived age needs both dates, and the birth date must not be
                            // after the specimen date. Otherwise it stays empty.
                            if (selectedBirthDate != DateTime.MinValue && testDate != DateTime.MinValue && selectedBirthDate <= testDate)
                            {
                                // The age is the number of whole years, using 365.25 days per year
                                // and dropping the fraction. For example, 3652 days / 365.25 =
                                // 9.998, which gives "9". testDate comes from the specimen
                                // date read earlier on this row. If that column is missing,
                                // testDate keeps its value from an earlier row.
                                ageFromBirthDateStr = ((int)(testDate.Subtract(selectedBirthDate).TotalDays / 365.25)).ToString();

                                if (exportFormat == TorroTec.DataFileFormats.PAHO_ReLAVRA)
                                {
                                    // Only the ReLAVRA layout has a date of birth column. Other
                                    // formats use the date of birth only to work out the age.
                                    birthDateStr = selectedBirthDate.ToInvarientString("yyyy-MM-dd");
                                }
                            }
                        }

                        // A typed-in age always takes priority over one worked out from the date
                        // of birth.
                        if (string.IsNullOrWhiteSpace(age))
                        { age = ageFromBirthDateStr; } // Insert the age from the date of birth, if we got one.
                        else
                        {
                            // A non-numeric age is only converted when it ends in d, w or m. Days
                            // and weeks count as 0 years. Months from 12m to 23m count as 1 and
                            // 24m counts as 2. Any other month value counts as 0, so "36m" becomes
                            // "0". Other suffixes such as "y" are left as they are.
                            if (exportFormat != TorroTec.DataFileFormats.PAHO_ReLAVRA && !int.TryParse(age, out var x))
                            { // If not PAHO, and age is not a number, try to find the age.
                                switch (Strings.Right(age, 1).NullSafeLowerInvariant() ?? "")
                                {
                                    case "d":
                                    case "w":
                                        {
                                            age = "0";
                                            break;
                                        }

                                    case "m":
                                        {
                                            switch (age.NullSafeLowerInvariant() ?? "")
                                            {
                                                case "12m":
                                                case "22m":
                                                case "13m":
                                                case "23m":
                                                case "14m":
                                                case "15m":
                                                case "16m":
                                                case "17m":
                                                case "18m":
                                                case "19m":
                                                case "20m":
                                                case "21m":
                                                    {
                                                        age = "1";
                                                        break;
                                                    }

                                                case "24m":
                                                    {
                                                        age = "2";
                                                        break;
                                                    }

                                                default:
                                                    {
                                                        age = "0";
                                                        break;
                                                    }
                                            }

                                            break;
                                        }
                                }
                            }
                        }

                        // Assign unknown age if missing data, except for EARS-Net
                        if (!earsNetCountry && string.IsNullOrWhiteSpace(age))
                        {
                            age = "UNK";
                        }

                        // Request a random number if a specimen number is not available
                        if (string.IsNullOrWhiteSpace(patientID))
                        {
                            // A patient id is always filled in. With neither an id nor a specimen
                            // number, a random non-negative number is used, so two rows of one
                            // patient get different ids.
                            if (string.IsNullOrWhiteSpace(specNum))
                            {
                                patientID = random.Next().ToString();
                            }
                            else
                            {
                                // The specimen number and the age are joined without a separator,
                                // so specimen "S123" with age "45" gives "S12345".
                                patientID = specNum + age;
                            }
                        }

                        // Select specimen type
                        if (isFieldPresent[17])
                        {
                            // The numeric specimen code is read untrimmed and compared exactly
                            // with the codes from the specimen list.
                            numericSpecimenCode = reader[TorroTec.CommonFields.Hidden.SpecimenTypeNumeric].NullSafeString();
                        }
                        else
                        {
                            numericSpecimenCode = string.Empty;
                        }

                        // ReLAVRA lines carry the lab's English specimen code rather than the
                        // EARS-Net specimen names. Each numeric code, the empty one included, is
                        // worked out once and then served from the cache.
                        if ((exportFormat ?? "") == (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? ""))
                        {
                            // Get value from the regular lookup table
                            if (earsNetSpecimenRelavraCache.ContainsKey(numericSpecimenCode))
                                sPECIMEN = earsNetSpecimenRelavraCache[numericSpecimenCode];
                            else if (!string.IsNullOrWhiteSpace(numericSpecimenCode))
                            {
                                // Code "90" is mapped straight to "ot", without searching the
                                // specimen list.
                                if (numericSpecimenCode == "90") sPECIMEN = "ot";

                                else sPECIMEN = Globals.s_specimens.FirstOrDefault(s => s.SpecimenTypeNumber == numericSpecimenCode).SpecimenCodeEnglish.NullSafeString();
                                // The lookup result is cached even when it is empty, so an unknown
                                // code is searched only once.
                                earsNetSpecimenRelavraCache.Add(numericSpecimenCode, sPECIMEN);
                            }
                            else
                            {
                                sPECIMEN = string.Empty;
                                earsNetSpecimenRelavraCache.Add(numericSpecimenCode, sPECIMEN);
                            }
                        }
                        else if (numericSpecimenCode == EARSNetSpecimenTypes.Blood)
                        {
                            // For EARS-Net and CAESAR only the two protocol specimens keep their
                            // own names: the blood code gives "BLOOD" and the cerebrospinal fluid
                            // code gives "CSF". Every other non-empty code becomes "OTHER", and an
                            // empty one becomes "UNK".
                            sPECIMEN = "BLOOD";
                        }
                        else if (numericSpecimenCode == EARSNetSpecimenTypes.CerebrospinalFluid)
                        {
                            sPECIMEN = "CSF";
                        }
                        else if (numericSpecimenCode == "89" || numericSpecimenCode == "90")
                        {
                            sPECIMEN = "OTHER";
                        }
                        else if (string.IsNullOrEmpty(numericSpecimenCode))
                        {
                            sPECIMEN = "UNK";
                        }
                        else
                        {
                            sPECIMEN = "OTHER";
                        }

                        // Select hospital label
                        population = string.Empty;
                        if (isFieldPresent[2])
                        {
                            // The hospital label from EARSS_HOSP is passed through SmartUpperCase
                            // and trimmed. The two fallback sources below are treated the same
                            // way.
                            population = modDatabaseTools.SmartUpperCase(reader["EARSS_HOSP"].NullSafeString()).Trim();
                        }

                        // The hospital label is taken from EARSS_HOSP, then HOSP_CODE, then
                        // Institution, using the first one that is not empty. If all three are
                        // empty, the fallback is laboratory + "-X", so the label is never blank.
                        if (string.IsNullOrEmpty(population))
                        {
                            if (isOtherFieldPresent[2])
                            {
                                population = modDatabaseTools.SmartUpperCase(reader["HOSP_CODE"].NullSafeString()).Trim();
                            }
                        }

                        if (string.IsNullOrEmpty(population))
                        {
                            if (isFieldPresent[23])
                            {
                                population = modDatabaseTools.SmartUpperCase(reader[TorroTec.CommonFields.Location.Institution].NullSafeString()).Trim();
                            }
                        }

                        // Make sure that this value is not empty
                        if (string.IsNullOrEmpty(population))
                        {
                            // With laboratory "LAB1" and no hospital data, the label becomes
                            // "LAB1-X".
                            population = laboratory + "-X";
                        }

                        origin = string.Empty;
                        // EARSS_ORIG wins whenever the column exists, even if its value is empty.
                        // The hidden origin column is read only when EARSS_ORIG is missing.
                        if (isFieldPresent[3])
                        {
                            // Values from EARSS_ORIG are kept as read, including "h", "f" and "a".
                            // Those three are cleared only when they come from the hidden origin
                            // column.
                            origin = reader["EARSS_ORIG"].NullSafeString().Trim();
                        }
                        else if (isOtherFieldPresent[3])
                        {
                            origin = reader[TorroTec.CommonFields.Hidden.Origin].NullSafeString().Trim();
                            // In the general origin field, the codes "h", "f" and "a" are cleared
                            // so that the ward type or department can fill in the origin below.
                            switch (origin ?? "")
                            {
                                case "h":
                                case "f":
                                case "a":
                                    {
                                        origin = string.Empty;
                                        break;
                                    }
                            }
                        }
                        else
                        {
                            origin = string.Empty;
                        }

                        string patientWard = string.Empty;
                        // The ward is read only for ReLAVRA, the one layout with a Ward column.
                        // The & operator evaluates both sides, which here only compares strings
                        // and reads a flag.
                        if ((exportFormat ?? "") == (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? "") & location_Ward)
                        {
                            patientWard = reader[TorroTec.CommonFields.Location.Ward].NullSafeString();
                        }

                        // Select patient location and other variables
                        department = string.Empty;
                        unit = string.Empty;
                        if (isFieldPresent[15])
                        {
                            // The department is lowercased by SmartLowerCase and trimmed, and the
                            // unit and origin switches below match against this text.
                            department = modDatabaseTools.SmartLowerCase(reader[TorroTec.CommonFields.Location.Department].NullSafeString()).Trim();
                        }
                        else
                        {
                            department = string.Empty;
                        }

                        // MAP WARD TYPES TO EARSS-NET CLASSIFICATIONS, AND ASSIGN UNKNOWN IF NO DATA
                        string providedOriginCode = string.Empty;
                        if (isFieldPresent[24])
                        {
                            // The ward type is trimmed and lowercased. It fills the origin when no
                            // origin was read, and ReLAVRA also writes it as it is in its WardType
                            // column.
                            providedOriginCode = reader[TorroTec.CommonFields.Location.WardType].NullSafeString().Trim().ToLowerInvariant();
                        }

                        // The ward, unit and origin mapping is different for CAESAR. Most CAESAR
                        // pediatric and ICU wards become unit "O", and the ward itself is written
                        // as origin. The emergency ward maps to origin "ED".
                        if (!caesarCountry)
                        {
                            // This branch serves EARS-Net countries and ReLAVRA. Because
                            // earsNetCountry is false for ReLAVRA, EARS-Net gets "OTH" for other
                            // and blank for unknown, while ReLAVRA gets "O" and "UNK".
                            switch (department ?? "")
                            {
                                case "med":
                                case "INTMED":
                                    {
                                        unit = "INTMED";
                                        break;
                                    }

                                case "ped":
                                case "pdn":
                                case "PEDS":
                                    {
                                        unit = "PEDS";
                                        break;
                                    }

                                case "pic":
                                case "pni":
                                case "neo":
                                case "nicu":
                                case "picu":
                                case "PEDSICU":
                                    {
                                        // The codes pic, pni, neo, nicu and picu all give unit
                                        // PEDSICU here. The CAESAR branch gives them unit O with
                                        // origin INPAT-ICU.
                                        unit = "PEDSICU";
                                        break;
                                    }

                                case "sur":
                                case "SURG":
                                    {
                                        unit = "SURG";
                                        break;
                                    }

                                case "hao":
                                case "ho":
                                case "ONCOL":
                                    {
                                        // Here "hao" and "ho" give ONCOL. In the CAESAR branch
                                        // they give HAEMAT, and ONCOL comes from "onc".
                                        unit = "ONCOL";
                                        break;
                                    }

                                case "obg":
                                case "OBGYN":
                                    {
                                        unit = "OBGYN";
                                        break;
                                    }

                                case "icu":
                                case "int":
                                case "ICU":
                                    {
                                        unit = "ICU";
                                        break;
                                    }

                                case "eme":
                                case "ED":
                                    {
                                        unit = "ED";
                                        break;
                                    }

                                case "uro":
                                case "URO":
                                    {
                                        unit = "URO";
                                        break;
                                    }

                                case "inf":
                                case "INFECT":
                                    {
                                        unit = "INFECT";
                                        break;
                                    }

                                case "oth":
                                case "O":
                                    {
                                        // "oth" becomes OTH for EARS-Net and O for ReLAVRA.
                                        if (earsNetCountry)
                                        {
                                            unit = "OTH";
                                        }
                                        else
                                        {
                                            unit = "O";
                                        }

                                        break;
                                    }

                                default:
                                    {
                                        // An unmapped or empty department leaves the unit blank
                                        // for EARS-Net and gives "UNK" for ReLAVRA.
                                        if (earsNetCountry)
                                        {
                                            unit = string.Empty;
                                        }
                                        else
                                        {
                                            unit = "UNK";
                                        }

                                        break;
                                    }
                            }

                            // The ward type is only used when no origin was found. For CAESAR, the
                            // department switch above may already have set origin, and then it
                            // takes priority.
                            if (string.IsNullOrEmpty(origin) && !string.IsNullOrEmpty(providedOriginCode))
                            {
                                // A ward type such as "in" copied here is then translated by the
                                // origin switch below, giving INPAT.
                                origin = providedOriginCode;
                            }

                            // Codes that are not listed here pass through unchanged and are
                            // exported as they are.
                            switch (origin ?? "")
                            {
                                // The inpatient codes, including the numeric "1" and "icu", all
                                // give INPAT. Unlike in the CAESAR branch, ICU is not split off
                                // from other inpatients.
                                case "1":
                                case "in":
                                case "int":
                                case "inx":
                                case "icu":
                                    {
                                        origin = "INPAT";
                                        break;
                                    }

                                // The codes 2, out, nur and com give OUTPAT.
                                case "2":
                                case "out":
                                case "nur":
                                case "com":
                                    {
                                        origin = "OUTPAT";
                                        break;
                                    }

                                case "8":
                                case "oth":
                                case "eme":
                                case "hos":
                                    {
                                        // The codes 8, oth, eme and hos give OTH for EARS-Net and
                                        // O for ReLAVRA. A value set here stops the department
                                        // fallback below.
                                        if (earsNetCountry)
                                        {
                                            origin = "OTH";
                                        }
                                        else
                                        {
                                            origin = "O";
                                        }

                                        break;
                                    }

                                case "9":
                                case "unk":
                                    {
                                        // For EARS-Net, "9" and "unk" become blank, so the
                                        // department fallback below can still fill in the origin.
                                        // For ReLAVRA "UNK" is kept and the fallback is skipped.
                                        if (earsNetCountry)
                                        {
                                            origin = string.Empty;
                                        }
                                        else
                                        {
                                            origin = "UNK";
                                        }

                                        break;
                                    }
                            }

                            // The department is the last place to get an origin from. This only
                            // happens when the origin is still empty, including when it was
                            // cleared by the "8"/"oth"/"hos" mapping.
                            if (string.IsNullOrEmpty(origin) && isFieldPresent[15])
                            {
                                // For example, with no origin and no ward type, department "sur"
                                // gives INPAT and "out" gives OUTPAT. The fallback only runs when
                                // the department column exists.
                                switch (department ?? "")
                                {
                                    case "in":
                                    case "med":
                                    case "int":
                                    case "icu":
                                    case "ped":
                                    case "sur":
                                    case "pic":
                                    case "neo":
                                    case "hao":
                                    case "uro":
                                    case "inf":
                                    case "mix":
                                    case "pdn":
                                    case "pni":
                                    case "obg":
                                        {
                                            origin = "INPAT";
                                            break;
                                        }

                                    case "out":
                                    case "com":
                                        {
                                            origin = "OUTPAT";
                                            break;
                                        }

                                    case "oth":
                                    case "eme":
                                        {
                                            if (earsNetCountry)
                                            {
                                                origin = "OTH";
                                            }
                                            else
                                            {
                                                origin = "O";
                                            }

                                            break;
                                        }

                                    // Departments that are not listed leave the origin blank for
                                    // EARS-Net and give "UNK" for ReLAVRA.
                                    default:
                                        {
                                            if (earsNetCountry)
                                            {
                                                origin = string.Empty;
                                            }
                                            else
                                            {
                                                origin = "UNK";
                                            }

                                            break;
                                        }
                                }
                            }
                        }
                        else // CAESAR countries
                        {
                            // For CAESAR the department can set the origin as well as the unit.
                            // When it does, it overwrites any origin read from EARSS_ORIG or the
                            // hidden origin column. Pediatric codes give unit O with origin
                            // INPAT-NONICU, and "eme" gives no unit with origin ED.
                            switch (department ?? "")
                            {
                                case "med":
                                case "INTMED":
                                    {
                                        unit = "INTMED";
                                        break;
                                    }

                                case "sur":
                                case "SURG":
                                    {
                                        unit = "SURG";
                                        break;
                                    }

                                case "ped":
                                case "pdn":
                                case "PEDS":
                                    {
                                        unit = "O";
                                        origin = "INPAT-NONICU";
                                        break;
                                    }

                                case "obg":
                                case "OBGYN":
                                    {
                                        unit = "OBGYN";
                                        break;
                                    }

                                case "onc":
                                case "ONCOL":
                                    {
                                        unit = "ONCOL";
                                        break;
                                    }

                                case "pic":
                                case "pni":
                                case "neo":
                                case "nicu":
                                case "picu":
                                case "PEDSICU":
                                    {
                                        unit = "O";
                                        origin = "INPAT-ICU";
                                        break;
                                    }

                                case "icu":
                                case "int":
                                case "ICU":
                                    {
                                        unit = "O";
                                        origin = "INPAT-ICU";
                                        break;
                                    }

                                case "hae":
                                case "hao":
                                case "ho":
                                    {
                                        // The codes "hae", "hao" and "ho" give HAEMAT.
                                        unit = "HAEMAT";
                                        break;
                                    }

                                case "uro":
                                case "URO":
                                    {
                                        unit = "URO";
                                        break;
                                    }

                                case "inf":
                                case "INFECT":
                                    {
                                        unit = "INFECT";
                                        break;
                                    }

                                case "eme":
                                case "ED":
                                    {
                                        unit = string.Empty;
                                        origin = "ED";
                                        break;
                                    }

                                case "oth":
                                case "O":
                                    {
                                        // "oth" gives unit O without touching the origin.
                                        unit = "O";
                                        break;
                                    }

                                default:
                                    {
                                        // An unmapped or empty department gives unit "UNK".
                                        // EARS-Net countries get a blank unit for the same input.
                                        unit = "UNK";
                                        break;
                                    }
                            }

                            // Map ward types to EARSS classifications
                            if (string.IsNullOrEmpty(origin) && !string.IsNullOrEmpty(providedOriginCode))
                            {
                                // The ward type fills the origin only when neither the origin
                                // columns nor the department cases above set one.
                                origin = providedOriginCode;
                            }

                            // Values already set by the department switch, such as INPAT-ICU or
                            // ED, are not listed here and pass through unchanged.
                            switch (origin ?? "")
                            {
                                case "1":
                                case "in":
                                case "int":
                                case "inx":
                                    {
                                        origin = "INPAT-NONICU";
                                        break;
                                    }

                                case "2":
                                case "out":
                                case "nur":
                                case "com":
                                    {
                                        origin = "OUTPAT";
                                        break;
                                    }

                                case "8":
                                case "oth":
                                case "hos":
                                    {
                                        // The codes 8, oth and hos are cleared, which lets the
                                        // department fallback below try again. A department of
                                        // "oth" there also gives an empty origin, so such lines
                                        // can end with a blank origin.
                                        origin = string.Empty;
                                        break;
                                    }

                                case "eme":
                                    {
                                        origin = "ED";
                                        break;
                                    }

                                case "9":
                                case "unk":
                                    {
                                        origin = "UNK";
                                        break;
                                    }

                                case "icu":
                                    {
                                        origin = "INPAT-ICU";
                                        break;
                                    }
                            }

                            // For example, with no origin, department "icu" gives INPAT-ICU, "eme"
                            // gives ED, and any department not listed gives UNK.
                            if (string.IsNullOrEmpty(origin) && isFieldPresent[15])
                            {
                                switch (department ?? "")
                                {
                                    case "in":
                                    case "med":
                                    case "int":
                                    case "ped":
                                    case "sur":
                                    case "neo":
                                    case "hao":
                                    case "uro":
                                    case "pic":
                                    case "mix":
                                    case "inf":
                                    case "pdn":
                                    case "pni":
                                    case "obg":
                                        {
                                            origin = "INPAT-NONICU";
                                            break;
                                        }

                                    case "icu":
                                        {
                                            origin = "INPAT-ICU";
                                            break;
                                        }

                                    case "out":
                                    case "com":
                                        {
                                            origin = "OUTPAT";
                                            break;
                                        }

                                    case "eme":
                                        {
                                            origin = "ED";
                                            break;
                                        }

                                    case "oth":
                                        {
                                            origin = string.Empty;
                                            break;
                                        }

                                    default:
                                        {
                                            origin = "UNK";
                                            break;
                                        }
                                }
                            }
                        }

                        // Select MRSA value
                        mrsa = string.Empty;
                        // The mecA value comes from EARSS_MECA and, when that column is missing or
                        // empty, from the mecA PCR field.
                        if (isFieldPresent[5])
                        {
                            mrsa = reader["EARSS_MECA"].NullSafeString().Trim();
                        }

                        if (string.IsNullOrEmpty(mrsa))
                        {
                            if (isOtherFieldPresent[5])
                            {
                                mrsa = reader[TorroTec.CommonFields.Microbiology.MecA_PCR].NullSafeString().Trim();
                            }
                        }

                        // mecA and PBP2a are only mapped for S. aureus. Values other than
                        // 1/+/2/- are treated as unknown.
                        if (organism == "sau")
                        {
                            // For example, "+" gives "1" in an EARS-Net country and "POS" in a
                            // CAESAR country or ReLAVRA, while "-" gives "0" or "NEG".
                            switch (mrsa ?? "")
                            {
                                case "1":
                                case "+":
                                    {
                                        if (earsNetCountry)
                                        {
                                            cec_mecA = "1";
                                        }
                                        else
                                        {
                                            cec_mecA = "POS";
                                        }

                                        break;
                                    }

                                case "2":
                                case "-":
                                    {
                                        if (earsNetCountry)
                                        {
                                            cec_mecA = "0";
                                        }
                                        else
                                        {
                                            cec_mecA = "NEG";
                                        }

                                        break;
                                    }

                                case "9":
                                case "":
                                default:
                                    {
                                        if (earsNetCountry)
                                        {
                                            cec_mecA = string.Empty;
                                        }
                                        else
                                        {
                                            cec_mecA = "UNK";
                                        }

                                        break;
                                    }
                            }
                        }
                        else
                        {
                            // Every other organism gets a blank mecA column, whatever was read.
                            cec_mecA = string.Empty;
                        }

                        // Select pbp2a value
                        pbp2a = string.Empty;
                        // PBP2a comes from EARSS_PBP2 first, and from PBP2A_AGGL when that column
                        // is missing or empty.
                        if (isFieldPresent[20])
                        {
                            pbp2a = reader["EARSS_PBP2"].NullSafeString().Trim();
                        }

                        if (string.IsNullOrEmpty(pbp2a))
                        {
                            if (isOtherFieldPresent[20])
                            {
                                pbp2a = reader["PBP2A_AGGL"].NullSafeString().Trim();
                            }
                        }

                        if (organism == "sau")
                        {
                            // The mapping is the same as for mecA: "1" or "+" give "1" or "POS",
                            // and "2" or "-" give "0" or "NEG".
                            switch (pbp2a ?? "")
                            {
                                case "1":
                                case "+":
                                    {
                                        if (earsNetCountry)
                                        {
                                            cec_PBP2a = "1";
                                        }
                                        else
                                        {
                                            cec_PBP2a = "POS";
                                        }

                                        break;
                                    }

                                case "2":
                                case "-":
                                    {
                                        if (earsNetCountry)
                                        {
                                            cec_PBP2a = "0";
                                        }
                                        else
                                        {
                                            cec_PBP2a = "NEG";
                                        }

                                        break;
                                    }

                                case "9":
                                case "":
                                default:
                                    {
                                        if (earsNetCountry)
                                        {
                                            cec_PBP2a = string.Empty;
                                        }
                                        else
                                        {
                                            cec_PBP2a = "UNK";
                                        }

                                        break;
                                    }
                            }
                        }
                        else
                        {
                            // Every other organism gets a blank PBP2a column, whatever was read.
                            cec_PBP2a = string.Empty;
                        }

                        // Select serotype
                        serotype = string.Empty;
                        if (isFieldPresent[21])
                        {
                            // Serotype is only exported for S. pneumoniae. The species prefix is
                            // removed, so "STREPTOCOCCUS PNEUMONIAE SEROTYPE 19A" becomes "19A".
                            // For EARS-Net it is then sent as "STRPNE_19A".
                            if ((genusSpecies ?? "") == (EARSNetOrganisms.Strep_pneumoniae ?? ""))
                            {
                                serotype = reader[TorroTec.CommonFields.Microbiology.Serotype].NullSafeString().Trim();
                                // The serogroup prefix is removed before the serotype prefix, and
                                // the text is uppercased at each step, so "Streptococcus
                                // pneumoniae serogroup 6" becomes "6".
                                serotype = TorroTec.String_Ext.NullSafeUpperInvariant(serotype).Replace("STREPTOCOCCUS PNEUMONIAE SEROGROUP", "").Trim();
                                serotype = TorroTec.String_Ext.NullSafeUpperInvariant(serotype).Replace("STREPTOCOCCUS PNEUMONIAE SEROTYPE", "").Trim();
                                switch (TorroTec.String_Ext.NullSafeUpperInvariant(serotype) ?? "")
                                {
                                    // The ", OTHER" and untypable texts contain neither prefix, so
                                    // they survive the replacements and are matched whole here.
                                    case "STREPTOCOCCUS PNEUMONIAE, OTHER":
                                        {
                                            if (earsNetCountry)
                                            {
                                                serotype = "STRPNE_UNK";
                                            }
                                            else
                                            {
                                                serotype = "Unk";
                                            }

                                            break;
                                        }

                                    case "STREPTOCOCCUS PNEUMONIAE, UNTYPABLE":
                                    case "STREPTOCOCCUS PNEUMONIAE, NONTYPABLE":
                                    case "STREPTOCOCCUS PNEUMONIAE, NONTYPEABLE":
                                        {
                                            if (earsNetCountry)
                                            {
                                                serotype = "STRPNE_NTYP";
                                            }
                                            else
                                            {
                                                serotype = "Unk";
                                            }

                                            break;
                                        }

                                    default:
                                        {
                                            // A blank serotype stays blank. Outside EARS-Net the
                                            // cleaned text is written without the STRPNE_ prefix.
                                            if (earsNetCountry && !string.IsNullOrWhiteSpace(serotype))
                                            {
                                                serotype = string.Format("STRPNE_{0}", serotype);
                                            }

                                            break;
                                        }
                                }
                            }
                        }

                        oxaSCREEN = string.Empty;
                        if (isFieldPresent[22])
                        {
                            // Read and trimmed on every row. It is only used later to fill an
                            // empty S. aureus oxacillin MIC result.
                            oxaSCREEN = reader["OXA_SCREEN"].NullSafeString().Trim();
                        }

                        // Select admission date
                        if (isFieldPresent[7])
                        {
                            // An admission date of MinValue counts as missing and is written
                            // blank.
                            DateTime dateOfAdmit = reader[TorroTec.CommonFields.Location.DateOfAdmission].NullSafeSQLiteDate();
                            if (dateOfAdmit == DateTime.MinValue)
                            {
                                admittedToThisHospitalFromDT = string.Empty;
                            }
                            else
                            {
                                // The invariant yyyy-MM-dd form gives the same shape as the
                                // specimen date.
                                admittedToThisHospitalFromDT = dateOfAdmit.ToInvarientString("yyyy-MM-dd");
                            }
                        }
                        else
                        {
                            admittedToThisHospitalFromDT = string.Empty;
                        }

                        // Select ESBL
                        aCQresult_ESBL = string.Empty;
                        if (isFieldPresent[8])
                        {
                            aCQresult_ESBL = reader[TorroTec.CommonFields.Microbiology.ESBL].NullSafeString().Trim();
                            switch (aCQresult_ESBL ?? "")
                            {
                                // "+" or "1" give "1" for EARS-Net and "POS" otherwise, and "-" or
                                // "2" give "0" or "NEG".
                                case "+":
                                case "1":
                                    {
                                        if (earsNetCountry)
                                        {
                                            aCQresult_ESBL = "1";
                                        }
                                        else
                                        {
                                            aCQresult_ESBL = "POS";
                                        }

                                        break;
                                    }

                                case "-":
                                case "2":
                                    {
                                        if (earsNetCountry)
                                        {
                                            aCQresult_ESBL = "0";
                                        }
                                        else
                                        {
                                            aCQresult_ESBL = "NEG";
                                        }

                                        break;
                                    }

                                // ESBL and carbapenemase results that are missing or unrecognised
                                // count as unknown only for E. coli and K. pneumoniae. For other
                                // organisms the value is left blank.
                                default:
                                    {
                                        if (organism == "eco" || organism == "kpn")
                                        {
                                            if (earsNetCountry)
                                            {
                                                aCQresult_ESBL = string.Empty;
                                            }
                                            else
                                            {
                                                aCQresult_ESBL = "UNK";
                                            }
                                        }
                                        else
                                        {
                                            aCQresult_ESBL = string.Empty;
                                        }

                                        break;
                                    }
                            }
                        }
                        else
                        {
                            aCQresult_ESBL = string.Empty;
                        }

                        // Select EARSS carbapenemases
                        earssResult_Carbapenemases = string.Empty;
                        // When the carbapenem column is missing, every organism gets a blank
                        // value, including E. coli and K. pneumoniae in CAESAR countries. Only a
                        // value that is present but unrecognised gives "UNK".
                        if (isFieldPresent[25])
                        {
                            switch (reader[TorroTec.CommonFields.Microbiology.CarbapenemResistance].NullSafeString().Trim() ?? "")
                            {
                                case "+":
                                // Same mapping as ESBL: "+" or "1" give "1" or "POS", and "-" or
                                // "2" give "0" or "NEG".
                                case "1":
                                    {
                                        if (earsNetCountry)
                                        {
                                            earssResult_Carbapenemases = "1";
                                        }
                                        else
                                        {
                                            earssResult_Carbapenemases = "POS";
                                        }

                                        break;
                                    }

                                case "-":
                                case "2":
                                    {
                                        if (earsNetCountry)
                                        {
                                            earssResult_Carbapenemases = "0";
                                        }
                                        else
                                        {
                                            earssResult_Carbapenemases = "NEG";
                                        }

                                        break;
                                    }

                                default:
                                    {
                                        if (organism == "eco" || organism == "kpn")
                                        {
                                            if (earsNetCountry)
                                            {
                                                earssResult_Carbapenemases = string.Empty;
                                            }
                                            else
                                            {
                                                earssResult_Carbapenemases = "UNK";
                                            }
                                        }
                                        else
                                        {
                                            earssResult_Carbapenemases = string.Empty;
                                        }

                                        break;
                                    }
                            }
                        }
                        else
                        {
                            earssResult_Carbapenemases = string.Empty;
                        }

                        // These ReLAVRA-only values start empty on each row and stay empty for the
                        // other formats, whose layouts have no columns for them.
                        string pahoLocalIsolateNumber = string.Empty, pahoIcIc = string.Empty, pahoInfectionOrigin = string.Empty, pahoFungalIdentificationMethod = string.Empty, pahoFungalIdentificationSoftwareVersion = string.Empty, pahoFungalGeneForIdentification = string.Empty, pahoFungalSusceptibilityTestMethod = string.Empty;
                        if ((exportFormat ?? "") == (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? ""))
                        {
                            // PAHO ReLAVRA format export.
                            if (isolateNumberField)
                            {
                                // The isolate number is read as stored, without trimming, for the
                                // ReLAVRA IsolateNumber column.
                                pahoLocalIsolateNumber = reader[TorroTec.CommonFields.Hidden.IsolateNumber].NullSafeString();
                            }
                            else
                            {
                                pahoLocalIsolateNumber = string.Empty;
                            }

                            if (targeted_NarrowSpectrum_Extended_or_Integrons)
                            {
                                pahoIcIc = reader[TorroTec.CommonFields.Microbiology.InducibleClindamycinResistance].NullSafeString().Trim();
                                // "+" or "1" give POS and "-" or "2" give NEG. Any other non-empty
                                // text gives UNK, and an empty value stays empty.
                                switch (pahoIcIc ?? "")
                                {
                                    case "+":
                                    case "1":
                                        {
                                            pahoIcIc = "POS";
                                            break;
                                        }

                                    case "-":
                                    case "2":
                                        {
                                            pahoIcIc = "NEG";
                                            break;
                                        }

                                    default:
                                        {
                                            if (!string.IsNullOrEmpty(pahoIcIc))
                                            {
                                                pahoIcIc = "UNK";
                                            }

                                            break;
                                        }
                                }
                            }
                            else
                            {
                                pahoIcIc = string.Empty;
                            }

                            if (infectionOriginField)
                            {
                                // The infection origin is written as read, with no mapping.
                                pahoInfectionOrigin = reader[TorroTec.CommonFields.Location.InfectionOrigin].NullSafeString();
                            }
                            else
                            {
                                pahoInfectionOrigin = string.Empty;
                            }

                            if (fungalTest_FungalIdentificationMethod)
                            {
                                pahoFungalIdentificationMethod = reader[TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalIdentificationMethod].NullSafeString(); // Fungal Identification Method
                            }
                            else
                            {
                                pahoFungalIdentificationMethod = string.Empty;
                            }

                            if (fungalTest_FungalIdentificationSoftwareVersion)
                            {
                                pahoFungalIdentificationSoftwareVersion = reader[TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalIdentificationSoftwareVersion].NullSafeString(); // Fungal Identification Software Version
                            }
                            else
                            {
                                pahoFungalIdentificationSoftwareVersion = string.Empty;
                            }

                            if (fungalTest_FungalGeneForIdentification)
                            {
                                pahoFungalGeneForIdentification = reader[TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalGeneForIdentification].NullSafeString(); // Target Gene for Fungal Identification
                            }
                            else
                            {
                                pahoFungalGeneForIdentification = string.Empty;
                            }

                            if (fungalTest_FungalSusceptibilityTestMethod)
                            {
                                pahoFungalSusceptibilityTestMethod = reader[TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalSusceptibilityTestMethod].NullSafeString(); // Fungal Susceptibility Test Method
                            }
                            else
                            {
                                pahoFungalSusceptibilityTestMethod = string.Empty;
                            }
                        }

                        // Enumerate all drugs tested for the selected guideline
                        for (int k = 1, loopTo13 = Information.UBound(Globals.s_analysisCurrentLabDrugs); k <= loopTo13; k++)
                        {
                            // Verify if this antibiotic must be included in reports.
                            if ((exportFormat ?? "") == (TorroTec.DataFileFormats.EARSNetCAESAR ?? ""))
                            {
                                // EARS-Net countries drop any drug, organism and specimen
                                // combination that lies outside the EARS-Net protocol. CAESAR
                                // countries keep every drug. The drug code is looked up through
                                // DrugNumber, so it stays correct even though k indexes the
                                // current lab drug list.
                                if (!modDatabaseTools.CaesarCountries.Contains(Globals.Laboratory.CountryCode) && !EARSNetIsolateRestrictions.IsolateInEARSNetProtocol(Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[k].DrugNumber].DrugCode, genusSpecies, numericSpecimenCode))
                                    continue;
                            }

                            // A drug marked as referenced already appears under another drug's
                            // column in comboDrug, so it gets no line of its own. This stops the
                            // same drug from being exported twice, once per test method.
                            if (!referencedDrug[k])
                            {
                                // The MIC and third-method values are reset for each head drug, so
                                // none carry over from the previous drug. Disk values are kept per
                                // test in disks instead.
                                comp_MIC = string.Empty;
                                TestVal_MIC = string.Empty;
                                sIR_Value_MIC = string.Empty;
                                comp_Zone = string.Empty;
                                TestVal_Zone = string.Empty;
                                sIR_Value_Zone = string.Empty;
                                // Collects the non-empty MIC and third-method interpretations of
                                // this drug. The disk interpretations travel in disks.
                                List<string> interpretationsFinal = new List<string>();
                                var disks = new List<DiskDrugInfo>();

                                for (n = 0; n <= 2; n++)
                                {
                                    // A slot of 0 means the drug has no test with method n.
                                    if (comboDrug[k, n] != 0)
                                    {
                                        // Make sure, regardless of the user have disks for a drug...
                                        TorroTec.Drug drug = Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[comboDrug[k, n]].DrugNumber];
                                        // The list starts with the test stored in the slot. For
                                        // disks, the extra tests from guidelineIndex are added
                                        // next, without this first one, so it is not read twice.
                                        List<int> applicableDrugDiffusionTests = new List<int> { comboDrug[k, n] };

                                        // ... if the breakpoint guidelines used to record the user's table actually have multiple disks for a drug (e.g. multiple SDD disks for one drug)
                                        if (n == 0 && guidelineIndex[drug.DrugGuideline][drug.DrugCode].Count > 1)
                                            // .. then add all the additional disks for the drug to the list of test results that we'll look through to determine if there was an
                                            // interpretation for this antibiotic.
                                            applicableDrugDiffusionTests.AddRange(guidelineIndex[drug.DrugGuideline][drug.DrugCode].Except(new[] { applicableDrugDiffusionTests.First() }));

                                        // For example, slot 0 holds disk 5 and guidelineIndex
                                        // lists [5, 9], so tests 5 and 9 are both read. This gives
                                        // two disk entries when both have results.
                                        for (int tests = 0; tests < applicableDrugDiffusionTests.Count; tests++)
                                        {
                                            int i1 = applicableDrugDiffusionTests[tests];
                                            // A reference into Globals.s_analysisCurrentLabDrugs,
                                            // so the result, value and interpretations are stored
                                            // in the shared array that the expert rule calls below
                                            // receive.
                                            ref CurrentDrug labDrug = ref Globals.s_analysisCurrentLabDrugs[i1];

                                            // Clearing first means a blank result cell never
                                            // leaves the previous row's result on this entry.
                                            labDrug.TestResultString = string.Empty;
                                            labDrug.TestResultValue = 0f;
                                            labDrug.TestInterpretationRaw = string.Empty;
                                            labDrug.TestInterpretationExpert = string.Empty;

                                            // Select test result value
                                            labDrug.TestResultString = reader[Globals.s_labDrugs[labDrug.DrugNumber].DrugCodeComplete].NullSafeString().Trim();

                                            // For legacy applications, map old OXA_SCREEN to the OXA result
                                            if ((organism ?? "") == "sau")
                                            {
                                                // For S. aureus, the oxacillin MIC is filled from
                                                // OXA_SCREEN only when the MIC value is empty. "+"
                                                // becomes R and "-" becomes S.
                                                if (Globals.s_labDrugs[labDrug.DrugNumber].DrugCode == "OXA" && Globals.s_labDrugs[labDrug.DrugNumber].TestMethod == TorroTec.Drug.TestCodes.MIC && !string.IsNullOrEmpty(oxaSCREEN) && string.IsNullOrEmpty(labDrug.TestResultString))
                                                {
                                                    // Only "+" and "-" are mapped. Any other screen
                                                    // value leaves the MIC result empty, and the test is
                                                    // then treated as having no result.
                                                    switch (oxaSCREEN ?? "")
                                                    {
                                                        case "+":
                                                            {
                                                                labDrug.TestResultString = "R";
                                                                break;
                                                            }

                                                        case "-":
                                                            {
                                                                labDrug.TestResultString = "S";
                                                                break;
                                                            }
                                                    }
                                                }
                                            }

                                            // Only tests with a result are interpreted. For the
                                            // others, the else branch clears the numeric value and
                                            // both interpretations.
                                            if (!string.IsNullOrEmpty(labDrug.TestResultString))
                                            {
                                                // Determine the test standard from the guideline code
                                                switch (Strings.Mid(Globals.s_labDrugs[labDrug.DrugNumber].DrugCodeComplete, 5, 1) ?? "")
                                                {
                                                    // The fifth character (counting from 1) of the
                                                    // complete drug code picks the standard: "N" gives
                                                    // CLSI and "E" gives EUCAST.
                                                    case "N":
                                                        {
                                                            testStandard = "CLSI";
                                                            break;
                                                        }

                                                    case "E":
                                                        {
                                                            testStandard = "EUCAST";
                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            // Any other character gives "OTH" for EARS-Net and
                                                            // "O" for CAESAR and ReLAVRA.
                                                            if (earsNetCountry)
                                                            {
                                                                testStandard = "OTH";
                                                            }
                                                            else
                                                            {
                                                                testStandard = "O";
                                                            }

                                                            break;
                                                        }
                                                }

                                                // The uncertain codes are folded before the numeric
                                                // conversion: "NS" and "R?" become "R", and "S?"
                                                // becomes "S".
                                                if (labDrug.TestResultString == "NS" || labDrug.TestResultString == "R?")
                                                {
                                                    labDrug.TestResultString = "R";
                                                }
                                                else if (labDrug.TestResultString == "S?")
                                                {
                                                    labDrug.TestResultString = "S";
                                                }

                                                // Assign test result a number to represent it
                                                labDrug.TestResultValue = GetDrugResultValue(ref labDrug.TestResultString, Globals.s_labDrugs[labDrug.DrugNumber].TestMethod);

                                                // Select test interpretation value
                                                applicableExpertRules = new int[1];
                                                // The field info array is rebuilt for every test
                                                // result before the expert rules are looked up, so
                                                // nothing carries over from the previous drug.
                                                m1_AnalysisLabDataFieldsOtherInfo = new DataFieldOtherInfo[Information.UBound(Globals.s_labDataFields) + 1];

                                                // interpretationType, noFieldData,
                                                // lastApplicableExpertRule and
                                                // ignoreExecutionButCompute are fresh for each call
                                                // and passed by reference. Their values after the
                                                // call are not read here.
                                                var interpretationType = "DATA ANALYSIS";
                                                bool noFieldData = false;
                                                int lastApplicableExpertRule = 0;
                                                bool ignoreExecutionButCompute = false;
                                                // The rule lookup runs after the result has been
                                                // stored on the drug entry and receives the current
                                                // row through reader. It fills
                                                // applicableExpertRules, which
                                                // GetExpertInterpretation then uses below.
                                                ExpertRules.GetApplicableExpertRules(ref interpretationType, ref Globals.s_expertRulesAbxInterpretation, ref applicableExpertRules, ref thisRule, ref noFieldData, ref Globals.s_labDataFields, ref m1_AnalysisLabDataFieldsOtherInfo, reader, null, currentOrganism, ref lastApplicableExpertRule, ref Globals.s_labDrugs, ref Globals.s_analysisCurrentLabDrugs, ref ignoreExecutionButCompute, ref excludeRunningRulesforKeyNumericOutputFields);

                                                // The raw interpretation comes from the numeric
                                                // value and the entry's low and high breakpoints,
                                                // with the SDD flag set when SDD_Range is not empty.
                                                // It is stored before the expert call, which
                                                // receives the same array and the index i1.
                                                labDrug.TestInterpretationRaw = GetRawInterpretation(ref labDrug.TestResultValue, ref labDrug.TestResultString, Globals.s_labDrugs[labDrug.DrugNumber].TestMethod, ref labDrug.LowBreakPoint, ref labDrug.HighBreakPoint, labDrug.BreakpointType, !string.IsNullOrEmpty(labDrug.SDD_Range));
                                                labDrug.TestInterpretationExpert = ExpertRules.GetExpertInterpretation(Globals.s_expertRulesAbxInterpretation, applicableExpertRules, Globals.s_labDrugs, Globals.s_analysisCurrentLabDrugs, i1);

                                                // The expert interpretation is folded the same way
                                                // as the result text, so only plain codes reach the
                                                // output.
                                                if (labDrug.TestInterpretationExpert == "NS" || labDrug.TestInterpretationExpert == "R?")
                                                {
                                                    labDrug.TestInterpretationExpert = "R";
                                                }
                                                else if (labDrug.TestInterpretationExpert == "S?")
                                                {
                                                    labDrug.TestInterpretationExpert = "S";
                                                }

                                                // Overrides for organism-drug interpretation exceptions
                                                switch (organism ?? "")
                                                {
                                                    // These organisms keep the expert interpretation
                                                    // unchanged.
                                                    case "eco":
                                                    case "kpn":
                                                    case "pmi":
                                                        {
                                                            // No exceptions so far
                                                            break;
                                                        }

                                                    case "sau":
                                                        {
                                                            // Here, a result value of 3 for an S. aureus
                                                            // vancomycin MIC is forced to S. This only happens
                                                            // when s_mic for that test method is 1.
                                                            if ((Globals.s_labDrugs[labDrug.DrugNumber].DrugCode ?? "") == "VAN" && Globals.s_mic[(int)Globals.s_labDrugs[labDrug.DrugNumber].TestMethod] == 1 && labDrug.TestResultValue == 3f)
                                                            {
                                                                labDrug.TestInterpretationExpert = "S"; // VAN 32
                                                            }

                                                            break;
                                                        }
                                                }

                                                // n decides where the interpretation goes. Disk
                                                // results become DiskDrugInfo entries, MIC results
                                                // fill the MIC fields, and method 2 results fill the
                                                // fields passed as the gradient arguments.
                                                switch (n)
                                                {
                                                    // DISK (0)
                                                    case 0:
                                                        {
                                                            // zoneValue starts as the result text and zoneSIR as
                                                            // the folded expert interpretation. Both are cleaned
                                                            // below before they are stored.
                                                            string zoneValue = labDrug.TestResultString;
                                                            string zoneSIR = labDrug.TestInterpretationExpert;
                                                            // The disk load is at most the first 12 characters
                                                            // of the drug's disk potency. Strings.Left returns
                                                            // the whole string when it is shorter.
                                                            string diskLoad = Strings.Left(Globals.s_labDrugs[labDrug.DrugNumber].DiskPotency, 12);

                                                            // For CAESAR countries, report SDD as I and NS as R
                                                            if ((exportFormat ?? "") == (TorroTec.DataFileFormats.EARSNetCAESAR ?? "") && modDatabaseTools.CaesarCountries.Contains(Globals.Laboratory.CountryCode))
                                                            {
                                                                switch (zoneSIR ?? "")
                                                                {
                                                                    case var code when code == (AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent ?? ""):
                                                                        {
                                                                            zoneSIR = AMR_Engine.Constants.InterpretationCodes.Intermediate;
                                                                            break;
                                                                        }

                                                                    case var code when code == (AMR_Engine.Constants.InterpretationCodes.NonSusceptible ?? ""):
                                                                        {
                                                                            zoneSIR = AMR_Engine.Constants.InterpretationCodes.Resistant;
                                                                            break;
                                                                        }
                                                                }
                                                            }

                                                            // Zone results that are only an interpretation (S,
                                                            // I, R, ?) are cleared so that only numbers go into
                                                            // the value column. If there is neither a value nor
                                                            // an interpretation, the disk load is left blank
                                                            // too.
                                                            switch (zoneValue ?? "")
                                                            {
                                                                case "?":
                                                                case "NS":
                                                                case "R?":
                                                                case "S?":
                                                                case "R":
                                                                case "I":
                                                                case "S":
                                                                    {
                                                                        zoneValue = string.Empty;
                                                                        break;
                                                                    }
                                                            }

                                                            if (string.IsNullOrEmpty(zoneSIR + zoneValue))
                                                            {
                                                                diskLoad = string.Empty;
                                                            }

                                                            // Trimmed after the interpretation-only check, so
                                                            // the numeric parse below sees no surrounding
                                                            // spaces.
                                                            zoneValue = zoneValue.Trim();
                                                            if (!string.IsNullOrWhiteSpace(zoneValue))
                                                            {
                                                                // Keep zone diameters within 6 to 50 mm
                                                                if (TorroTec.NumericExtensions.TryToInvariantInt(zoneValue, ref zoneDiameter))
                                                                {
                                                                    // Numeric zone diameters are limited to the range 6
                                                                    // to 50 mm, so 55 becomes "50" and 3 becomes "6".
                                                                    // For EARS-Net, values inside the range are
                                                                    // rewritten as plain integers, and anything that is
                                                                    // not numeric is dropped.
                                                                    if (zoneDiameter > 50)
                                                                    {
                                                                        zoneValue = TorroTec.NumericExtensions.ToInvariant(50);
                                                                    }
                                                                    else if (zoneDiameter < 6)
                                                                    {
                                                                        zoneValue = TorroTec.NumericExtensions.ToInvariant(6);
                                                                    }
                                                                    else if (earsNetCountry)
                                                                    {
                                                                        // For EARS-Net, a value inside the range is parsed
                                                                        // and written back, so "025" becomes "25".
                                                                        zoneValue = TorroTec.NumericExtensions.ToInvariant(TorroTec.NumericExtensions.ToInvariantInt(zoneValue));
                                                                    }
                                                                }
                                                                else if (earsNetCountry)
                                                                {
                                                                    zoneValue = string.Empty;
                                                                }
                                                            }

                                                            // Only disk tests with a result get an entry, and
                                                            // each entry carries its own value, interpretation
                                                            // and load.
                                                            disks.Add(new DiskDrugInfo(zoneValue, zoneSIR, diskLoad));
                                                            break;
                                                        }
                                                    // MIC (1)
                                                    case 1:
                                                        {
                                                            // The MIC interpretation kept here is written in the
                                                            // MIC SIR column. The entry's expert interpretation
                                                            // is also added to interpretationsFinal after the
                                                            // switch.
                                                            sIR_Value_MIC = labDrug.TestInterpretationExpert; // MIC interpretation (SIR only)
                                                            // For CAESAR countries, report SDD as I and NS as R
                                                            if ((exportFormat ?? "") == (TorroTec.DataFileFormats.EARSNetCAESAR ?? "")) {
                                                                if (modDatabaseTools.CaesarCountries.Contains(Globals.Laboratory.CountryCode)) {
                                                                    switch (sIR_Value_MIC ?? "") {
                                                                        case var code when code == (AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent ?? ""): {
                                                                                sIR_Value_MIC = AMR_Engine.Constants.InterpretationCodes.Intermediate;
                                                                                break;
                                                                            }

                                                                        case var code when code == (AMR_Engine.Constants.InterpretationCodes.NonSusceptible ?? ""): {
                                                                                sIR_Value_MIC = AMR_Engine.Constants.InterpretationCodes.Resistant;
                                                                                break;
                                                                            }
                                                                    }
                                                                }
                                                            }
                                                            {
                                                                string resultString = labDrug.TestResultString;
                                                                switch (Strings.Left(resultString, 1) ?? "") {
                                                                    case ">": {
                                                                            // A ">" prefix is split off as the sign, so ">32"
                                                                            // gives sign ">" and value "32".
                                                                            comp_MIC = ">";
                                                                            TestVal_MIC = Strings.Mid(resultString, 2);
                                                                            break;
                                                                        }

                                                                    // "<=" is assumed to be two characters long, so Mid
                                                                    // starts at 3 and "<=0.5" gives "0.5". A single "<"
                                                                    // such as "<0.5" would lose its first digit.
                                                                    case "<": {
                                                                            comp_MIC = "<=";
                                                                            TestVal_MIC = Strings.Mid(resultString, 3);
                                                                            break;
                                                                        }

                                                                    default: {
                                                                            // Without a sign the whole text is the value, for
                                                                            // example "4".
                                                                            comp_MIC = string.Empty;
                                                                            TestVal_MIC = resultString;
                                                                            break;
                                                                        }
                                                                }
                                                            }

                                                            // Sometimes the lab enters "0.5" as ".5", so change it to "0.5"
                                                            TestVal_MIC = TestVal_MIC.Replace(",", ".");
                                                            // Commas are turned into points first, so ",5"
                                                            // becomes ".5" and then "0.5".
                                                            if (TestVal_MIC.StartsWith("."))
                                                                TestVal_MIC = "0" + TestVal_MIC;

                                                            // A result that is only an interpretation leaves the
                                                            // value column empty. Its SIR still reaches the line
                                                            // through sIR_Value_MIC.
                                                            switch (TestVal_MIC ?? "")
                                                            {
                                                                case "?":
                                                                case "NS":
                                                                case "R?":
                                                                case "S?":
                                                                case "R":
                                                                case "I":
                                                                case "S":
                                                                    {
                                                                        TestVal_MIC = string.Empty;
                                                                        break;
                                                                    }
                                                            }

                                                            TestVal_MIC = TestVal_MIC.Trim();
                                                            // EARS-Net only accepts six characters here. Longer
                                                            // values are cut short, so "0.0625" is kept but
                                                            // "0.03125" becomes "0.0312".
                                                            if (earsNetCountry && TestVal_MIC.Length > 6) {
                                                                TestVal_MIC = TestVal_MIC.Substring(0, 6);
                                                            }

                                                            break;
                                                        }
                                                    // Test method 2
                                                    case 2:
                                                        {
                                                            // Method 2 uses the *_Zone variables, which are
                                                            // handed to PrintAntibioticRecordToFile as the
                                                            // gradient sign, SIR and value. The disk zone
                                                            // travels separately in DiskDrugInfo.
                                                            sIR_Value_Zone = labDrug.TestInterpretationExpert; // Interpretation (SIR only)
                                                            // For CAESAR countries, report SDD as I and NS as R
                                                            if ((exportFormat ?? "") == (TorroTec.DataFileFormats.EARSNetCAESAR ?? "")) {
                                                                if (modDatabaseTools.CaesarCountries.Contains(Globals.Laboratory.CountryCode)) {
                                                                    switch (sIR_Value_Zone ?? "") {
                                                                        case var code when code == (AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent ?? ""): {
                                                                                sIR_Value_Zone = AMR_Engine.Constants.InterpretationCodes.Intermediate;
                                                                                break;
                                                                            }

                                                                        case var code when code == (AMR_Engine.Constants.InterpretationCodes.NonSusceptible ?? ""): {
                                                                                sIR_Value_Zone = AMR_Engine.Constants.InterpretationCodes.Resistant;
                                                                                break;
                                                                            }
                                                                    }
                                                                }
                                                            }
                                                            {
                                                                string resultString = labDrug.TestResultString;
                                                                switch (Strings.Left(resultString, 1) ?? "") {
                                                                    case ">": {
                                                                            comp_Zone = ">";
                                                                            // The sign split works as in the MIC case above: ">"
                                                                            // removes one character, and "<" is written as "<="
                                                                            // and removes two.
                                                                            TestVal_Zone = Strings.Mid(resultString, 2);
                                                                            break;
                                                                        }

                                                                    case "<": {
                                                                            comp_Zone = "<=";
                                                                            TestVal_Zone = Strings.Mid(resultString, 3);
                                                                            break;
                                                                        }

                                                                    default: {
                                                                            comp_Zone = string.Empty;
                                                                            TestVal_Zone = resultString;
                                                                            break;
                                                                        }
                                                                }
                                                            }

                                                            // Sometimes the lab enters "0.5" as ".5", so change it to "0.5"
                                                            TestVal_Zone = TestVal_Zone.Replace(",", ".");
                                                            if (TestVal_Zone.StartsWith("."))
                                                                TestVal_Zone = "0" + TestVal_Zone;

                                                            switch (TestVal_Zone ?? "")
                                                            {
                                                                case "?":
                                                                case "NS":
                                                                case "R?":
                                                                case "S?":
                                                                case "R":
                                                                case "I":
                                                                case "S":
                                                                    {
                                                                        TestVal_Zone = string.Empty;
                                                                        break;
                                                                    }
                                                            }

                                                            TestVal_Zone = TestVal_Zone.Trim();
                                                            // For EARS-Net, gradient values longer than six
                                                            // characters are cut, as the MIC values are.
                                                            if (earsNetCountry && TestVal_Zone.Length > 6) {
                                                                TestVal_Zone = TestVal_Zone.Substring(0, 6);
                                                            }

                                                            break;
                                                        }
                                                }
                                            }
                                            else
                                            {
                                                // With no result, the numeric value and both
                                                // interpretations are cleared, so this test adds
                                                // nothing to interpretationsFinal.
                                                labDrug.TestResultValue = 0f;
                                                labDrug.TestInterpretationRaw = string.Empty;
                                                labDrug.TestInterpretationExpert = string.Empty;
                                            }

                                            // Add to the interpretation column for the drug (can be multiple drug-method combinations assigned to the drug column)
                                            if (n != 0)
                                            {
                                                // Disk interpretations are left out here, because
                                                // each one travels with its own DiskDrugInfo line.
                                                labDrug.TestInterpretationExpert = labDrug.TestInterpretationExpert.Trim();

                                                if (!string.IsNullOrEmpty(labDrug.TestInterpretationExpert))
                                                {
                                                    interpretationsFinal.Add(labDrug.TestInterpretationExpert);
                                                }
                                            }
                                        }
                                    }
                                }

                                // Ensure at least one row exists with an empty diameter/breakpoint value
                                if (!disks.Any())
                                {
                                    // A blank disk entry lets a drug tested only by MIC or method
                                    // 2 still produce one line, as long as it has an
                                    // interpretation.
                                    disks.Add(new DiskDrugInfo(string.Empty, string.Empty, string.Empty));
                                }

                                // Each disk entry gives its own line. The MIC and method 2 fields
                                // are the same on every line of the drug.
                                foreach (DiskDrugInfo disk in disks)
                                {
                                    var results = new List<string> { };
                                    // A line's candidate results are its own disk interpretation,
                                    // when present, followed by all the drug's non-disk
                                    // interpretations.
                                    if (!string.IsNullOrEmpty(disk.ZoneSIR))
                                        results.Add(disk.ZoneSIR);
                                    results.AddRange(interpretationsFinal);

                                    if (!results.Any())
                                        // Make sure we don't export data with missing results
                                        continue;

                                    // When several interpretations exist, the last one wins. The
                                    // disk interpretation goes first and the MIC and other method
                                    // results come after it, so a MIC result overrides the disk
                                    // result on the exported line.
                                    string result = results.Last();

                                    // ReLAVRA keeps inconclusive "?" results. EARS-Net and CAESAR
                                    // skip them.
                                    if ((exportFormat ?? "") != (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? ""))
                                    {
                                        // Don't export results that are inconclusive.
                                        if (result == "?")
                                            continue;

                                        // This drops every format except EARS-Net/CAESAR and PAHO
                                        // ReLAVRA. For any other exportFormat, no antibiotic lines
                                        // are written at all.
                                        if ((exportFormat ?? "") != (TorroTec.DataFileFormats.EARSNetCAESAR ?? ""))
                                            continue;
                                    }

                                    // The drug code comes from the head drug, so every test method
                                    // of one drug is exported under one code.
                                    drugCode = haveDrugColumn[k];

                                    string organism_WHONOTFORMATTED;
                                    // ReLAVRA lines carry the lab organism code. EARS-Net and
                                    // CAESAR lines carry the pathogen code in genusSpecies, which
                                    // is blank for organisms outside the mapping.
                                    if ((exportFormat ?? "") == (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? ""))
                                    {
                                        // Get the name for this organism stored in CALNEVIO
                                        organism_WHONOTFORMATTED = organism;
                                    }
                                    else
                                    {
                                        // Use the EARS-Net organism code
                                        organism_WHONOTFORMATTED = genusSpecies;
                                    }

                                    // Output antibiotic fields to record
                                    PrintAntibioticRecordToFile(fs, exportFormat, earsNetCountry, earsNetCaesarDataSource, systemID, protocolVersion, newUpd, surveyType, countryCode, labCountryCode, earssResult_Carbapenemases, laboratory, patientID, specNum, pahoLocalIsolateNumber, age, organism_WHONOTFORMATTED, unit, department, population, origin, providedOriginCode, patSex, sex, birthDateStr, admittedToThisHospitalFromDT, patientWard, sPECIMEN, dateofspecimen, serotype, hashSpecimenNumber, testStandard, disk.DiskLoad, drugCode, comp_Zone, sIR_Value_Zone, TestVal_Zone, sIR_Value_MIC, comp_MIC, TestVal_MIC, result, disk.ZoneSIR, disk.ZoneValue, aCQresult_ESBL, cec_PBP2a, cec_mecA, pahoIcIc, pahoInfectionOrigin, pahoFungalIdentificationMethod, pahoFungalIdentificationSoftwareVersion, pahoFungalGeneForIdentification, pahoFungalSusceptibilityTestMethod);
                                    // totalSaved counts lines written, not isolates. One isolate
                                    // can produce many lines.
                                    TallyRow(ref totalSaved); // Counts the row of data that we're saving
                                }
                            }
                        }

                        // The beta-lactamase row is only written for CAESAR countries and for PAHO ReLAVRA
                        if (!((exportFormat ?? "") == (TorroTec.DataFileFormats.EARSNetCAESAR ?? "") && modDatabaseTools.CaesarCountries.Contains(Globals.Laboratory.CountryCode)) && (exportFormat ?? "") != (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? ""))
                            continue;

                        // The beta-lactamase line needs its column in the query. Without that
                        // column, only drug lines are written for the row.
                        if (isFieldPresent[19])
                        {
                            string betaLactamaseSIR_Value = string.Empty;
                            comp_MIC = string.Empty;
                            sIR_Value_MIC = string.Empty;
                            TestVal_MIC = string.Empty;
                            comp_Zone = string.Empty;
                            sIR_Value_Zone = string.Empty;
                            TestVal_Zone = string.Empty;
                            // Only "+" and "-" produce a line, as R and S. Any other value writes
                            // nothing. The MIC and zone fields are cleared above so this line does
                            // not carry the last drug's values.
                            switch (reader[TorroTec.CommonFields.Microbiology.BetaLactamase].NullSafeString() ?? "")
                            {
                                case "+":
                                    {
                                        betaLactamaseSIR_Value = "R";
                                        break;
                                    }

                                case "-":
                                    {
                                        betaLactamaseSIR_Value = "S";
                                        break;
                                    }
                            }

                            if (!string.IsNullOrEmpty(betaLactamaseSIR_Value))
                            {
                                // Written with drug code BLA, no disk load or zone values, and R
                                // or S as the result. The EARS-Net protocol filter is not applied
                                // to this line.
                                drugCode = "BLA";

                                string organism_WHONOTFORMATTED2;
                                if ((exportFormat ?? "") == (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? ""))
                                {
                                    // Get the name for this organism stored in CALNEVIO
                                    organism_WHONOTFORMATTED2 = organism;
                                }
                                else
                                {
                                    // Use the EARS-Net organism code
                                    organism_WHONOTFORMATTED2 = genusSpecies;
                                }

                                // Every isolate field is the same as on the row's drug lines, so
                                // this line differs only in its drug, result and test fields.
                                PrintAntibioticRecordToFile(fs, exportFormat, earsNetCountry, earsNetCaesarDataSource, systemID, protocolVersion, newUpd, surveyType, countryCode, labCountryCode, earssResult_Carbapenemases, laboratory, patientID, specNum, pahoLocalIsolateNumber, age, organism_WHONOTFORMATTED2, unit, department, population, origin, providedOriginCode, patSex, sex, birthDateStr, admittedToThisHospitalFromDT, patientWard, sPECIMEN, dateofspecimen, serotype, hashSpecimenNumber, testStandard, string.Empty, drugCode, comp_Zone, sIR_Value_Zone, TestVal_Zone, sIR_Value_MIC, comp_MIC, TestVal_MIC, betaLactamaseSIR_Value, string.Empty, string.Empty, aCQresult_ESBL, cec_PBP2a, cec_mecA, pahoIcIc, pahoInfectionOrigin, pahoFungalIdentificationMethod, pahoFungalIdentificationSoftwareVersion, pahoFungalGeneForIdentification, pahoFungalSusceptibilityTestMethod);
                                // Counted in totalSaved the same way as a drug line.
                                TallyRow(ref totalSaved);
                            }
                        }
                    }
                }

                // Runs after the writer is closed. totalSaved counts the data lines written, not
                // the header.
                PrintAnalysisFinalTotals(true, totalSaved);
                // Always true when the method gets this far. Errors from the reader or the writer
                // leave the method as exceptions instead.
                return true;
            }
        }
    }
}
