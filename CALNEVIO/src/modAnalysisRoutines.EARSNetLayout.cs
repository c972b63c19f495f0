/*
 * Holds the fixed vocabulary and the line writer of the surveillance export run by SaveRecordset:
 * three CSV header layouts, EARS-Net pathogen codes, a lookup of the blood and cerebrospinal fluid
 * specimen codes, filters that decide which isolates and antibiotics each protocol takes, a holder
 * for one disk result, a line counter, and PrintAntibioticRecordToFile. SaveRecordset writes one
 * of the header arrays first and then calls PrintAntibioticRecordToFile once per result line,
 * counting each line with TallyRow. Headers and values are matched only by position, so a column
 * added to a header array must be added at the same place in the matching value list of
 * PrintAntibioticRecordToFile. The specimen codes are read from Globals.s_specimens on every
 * access, so they follow whatever specimen list is loaded when a row is processed.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class EARSNetRoutines
        {
            /// <summary>
            /// Header lines of the three export layouts, in the column order PrintAntibioticRecordToFile writes.
            /// </summary>
            internal class ExportFields
            {
                /// <summary>
                /// Thirty-five columns, matched one to one with the value list built for EARS-Net
                /// countries in PrintAntibioticRecordToFile. For example, the fourth column,
                /// Status, receives newUpd, and the sixth, DateUsedForStatistics, receives the
                /// specimen date.
                /// </summary>
                public static string[] EARSNet_Headers_v4 { get; } =
                {
                    CALNEVIO.EARSNet_Headers_v4.NationalRecordID, CALNEVIO.EARSNet_Headers_v4.SubjectCode, CALNEVIO.EARSNet_Headers_v4.ReportingCountry,
                    CALNEVIO.EARSNet_Headers_v4.Status, CALNEVIO.EARSNet_Headers_v4.HealthTopic, CALNEVIO.EARSNet_Headers_v4.DateUsedForStatistics,
                    CALNEVIO.EARSNet_Headers_v4.DataSource, CALNEVIO.EARSNet_Headers_v4.AntimicrobialAgent, CALNEVIO.EARSNet_Headers_v4.Age,
                    CALNEVIO.EARSNet_Headers_v4.DateOfHospitalisation, CALNEVIO.EARSNet_Headers_v4.ZoneTestDiskLoad, CALNEVIO.EARSNet_Headers_v4.ResultESBL,
                    CALNEVIO.EARSNet_Headers_v4.Gender, CALNEVIO.EARSNet_Headers_v4.HospitalId, CALNEVIO.EARSNet_Headers_v4.HospitalUnitType,
                    CALNEVIO.EARSNet_Headers_v4.IsolateId, CALNEVIO.EARSNet_Headers_v4.LaboratoryCode, CALNEVIO.EARSNet_Headers_v4.Pathogen,
                    CALNEVIO.EARSNet_Headers_v4.PatientId, CALNEVIO.EARSNet_Headers_v4.PatientType, CALNEVIO.EARSNet_Headers_v4.ResultCarbapenemase,
                    CALNEVIO.EARSNet_Headers_v4.GradSusceptibilitySign, CALNEVIO.EARSNet_Headers_v4.GradSIR, CALNEVIO.EARSNet_Headers_v4.GradValue,
                    CALNEVIO.EARSNet_Headers_v4.MICSusceptibilitySign, CALNEVIO.EARSNet_Headers_v4.MICSIR, CALNEVIO.EARSNet_Headers_v4.MICValue,
                    CALNEVIO.EARSNet_Headers_v4.ResultPbp2aAggl, CALNEVIO.EARSNet_Headers_v4.ResultPCRMec, CALNEVIO.EARSNet_Headers_v4.ZoneSIR,
                    CALNEVIO.EARSNet_Headers_v4.ZoneValue, CALNEVIO.EARSNet_Headers_v4.Serotype, CALNEVIO.EARSNet_Headers_v4.SIR,
                    CALNEVIO.EARSNet_Headers_v4.Specimen, CALNEVIO.EARSNet_Headers_v4.ReferenceGuidelinesSIR
                };

                /// <summary>
                /// Thirty-six columns: the EARS-Net list plus RecordTypeVersion in third place,
                /// which PrintAntibioticRecordToFile fills by inserting protocolVersion at index 2
                /// of its value list. The other columns keep the same relative order as in the
                /// EARS-Net layout.
                /// </summary>
                public static string[] CAESAR_Headers_v3 { get; } =
                {
                    CALNEVIO.CAESAR_Headers_v3.RecordID, CALNEVIO.CAESAR_Headers_v3.RecordType, CALNEVIO.CAESAR_Headers_v3.RecordTypeVersion,
                    CALNEVIO.CAESAR_Headers_v3.ReportingCountry, CALNEVIO.CAESAR_Headers_v3.Status, CALNEVIO.CAESAR_Headers_v3.Subject,
                    CALNEVIO.CAESAR_Headers_v3.DateUsedForStatistics, CALNEVIO.CAESAR_Headers_v3.DataSource, CALNEVIO.CAESAR_Headers_v3.Antibiotic,
                    CALNEVIO.CAESAR_Headers_v3.Age, CALNEVIO.CAESAR_Headers_v3.DateOfHospitalisation, CALNEVIO.CAESAR_Headers_v3.DiskLoad,
                    CALNEVIO.CAESAR_Headers_v3.ESBL, CALNEVIO.CAESAR_Headers_v3.Gender, CALNEVIO.CAESAR_Headers_v3.HospitalID,
                    CALNEVIO.CAESAR_Headers_v3.HospitalUnitType, CALNEVIO.CAESAR_Headers_v3.IsolateID, CALNEVIO.CAESAR_Headers_v3.LaboratoryCode,
                    CALNEVIO.CAESAR_Headers_v3.Pathogen, CALNEVIO.CAESAR_Headers_v3.PatientCounter, CALNEVIO.CAESAR_Headers_v3.PatientType,
                    CALNEVIO.CAESAR_Headers_v3.ResultCarbapenemases, CALNEVIO.CAESAR_Headers_v3.ResultGradSign, CALNEVIO.CAESAR_Headers_v3.ResultGradSIR,
                    CALNEVIO.CAESAR_Headers_v3.ResultGradValue, CALNEVIO.CAESAR_Headers_v3.ResultMICSign, CALNEVIO.CAESAR_Headers_v3.ResultMICSIR,
                    CALNEVIO.CAESAR_Headers_v3.ResultMICValue, CALNEVIO.CAESAR_Headers_v3.ResultPbp2aAggl, CALNEVIO.CAESAR_Headers_v3.ResultPCRMec,
                    CALNEVIO.CAESAR_Headers_v3.ResultZoneSIR, CALNEVIO.CAESAR_Headers_v3.ResultZoneValue, CALNEVIO.CAESAR_Headers_v3.Serotype,
                    CALNEVIO.CAESAR_Headers_v3.SIR, CALNEVIO.CAESAR_Headers_v3.Specimen, CALNEVIO.CAESAR_Headers_v3.ReferenceGuidelinesSIR
                };

                /// <summary>
                /// Forty-three literal column names, filled position by position by the PAHO branch
                /// of PrintAntibioticRecordToFile. Some names differ from what goes into them:
                /// IsolateNumber takes the local isolate number, SpecimenNumber takes the specimen
                /// number (hashed when requested), WardType takes the lowercased ward type code,
                /// and PatientType takes the mapped origin.
                /// </summary>
                public static string[] PAHO_Headers { get; } =
                {
                    "RecordTypeVersion", "Status", "Country", "Laboratory", "PatientId", "IsolateNumber", "SpecimenNumber", "Sex", "Age", "DateOfBirth",
                    "Institution", "Department", "WardType", "Ward", "HospitalUnitType", "PatientType", "DateOfAdmission", "SpecimenDate", "Specimen",
                    "Organism", "Serotype", "Antibiotic", "ReferenceGuidelinesSIR", "DiskLoad", "ZoneValue", "ZoneSIR", "MICSign", "MICValue", "MICSIR",
                    "GradSign", "GradValue", "GradSIR", "SIR", "ESBL", "Carbapenemase", "Pbp2a", "MecA", "InducibleClindamycin", "InfectionOrigin",
                    "FungalIdentificationMethod", "FungalIdentificationSoftwareVersion", "FungalGeneForIdentification", "FungalSusceptibilityTestMethod"
                };
            }

            /// <summary>
            /// EARS-Net pathogen codes of the organisms the protocol covers.
            /// </summary>
            internal class EARSNetOrganisms
            {
                /// <summary>
                /// These codes are the keys of the protocol drug table below. SaveRecordset also
                /// puts them in genusSpecies, based on the lab organism code, and EARS-Net and
                /// CAESAR lines write them in the organism column.
                /// </summary>
                public const string Staph_aureus = "STAAUR";
                public const string Strep_pneumoniae = "STRPNE";
                public const string Ent_faecalis = "ENCFAE";
                public const string Ent_faecium = "ENCFAI";
                public const string Esch_coli = "ESCCOL";
                public const string Kleb_pneumoniae = "KLEPNE";
                public const string Pseud_aeruginosa = "PSEAER";
                /// <summary>
                /// Unlike the species codes above, this one is assigned by genus (any organism
                /// whose genus code is AC-), so it covers every member of that genus.
                /// </summary>
                public const string AcinetobacterSpecies = "ACISPP";
            }

            /// <summary>
            /// Organism codes of the WHO blood culture (fungi) export.
            /// </summary>
            internal class WHO_BloodCultureOrganisms
            {
                /// <summary>
                /// SaveRecordset uses this code for the CAN genus only when the export format is
                /// GLASS_Fungi. In every other format such isolates get an empty genusSpecies.
                /// </summary>
                public const string CandidaSpecies = "CANSPP";
            }

            /// <summary>
            /// Numeric specimen types (as stored in the hidden numeric specimen field) of the two
            /// specimens EARS-Net collects, taken from the program's specimen list by English code.
            /// </summary>
            internal class EARSNetSpecimenTypes
            {
                /// <summary>
                /// Both properties search the specimen list again on each read, so comparing many
                /// rows against them repeats the search. They yield null when Globals.s_specimens
                /// is null, because the null-conditional operator skips the whole chain.
                /// </summary>
                public static string Blood => NumericCodeOf("bl");
                public static string CerebrospinalFluid => NumericCodeOf("sf");

                private static string NumericCodeOf(string englishCode)
                {
                    // Skip(1) leaves out entry 0 of the specimen list. The English code is matched
                    // ignoring case, so "BL" and "bl" find the same entry.
                    return Globals.s_specimens?.Skip(1).FirstOrDefault(s => string.Equals(s.SpecimenCodeEnglish, englishCode, StringComparison.OrdinalIgnoreCase)).SpecimenTypeNumber;
                }
            }

            /// <summary>
            /// Which isolates and antibiotics the EARS-Net and PAHO ReLAVRA protocols take.
            /// </summary>
            internal class EARSNetIsolateRestrictions
            {
                /// <summary>
                /// Shared drug list of the two Enterobacterales species. Each dictionary entry
                /// below copies it into its own HashSet, so changing one set does not change the
                /// other.
                /// </summary>
                private static readonly string[] s_enterobacteralesDrugs = { "AMP", "AMX", "AMC", "TZP", "CTX", "CRO", "CAZ", "FEP", "CIP", "LVX", "OFX", "MFX", "GEN", "TOB", "AMK", "IPM", "MEM", "ETP", "COL" };

                /// <summary>
                /// Lookup is by exact pathogen code, then by uppercase drug code. Codes that are
                /// not keys here, such as SALSPP or CANSPP, make IsolateInEARSNetProtocol return
                /// false for every drug.
                /// </summary>
                private static readonly Dictionary<string, HashSet<string>> s_protocolDrugs = new Dictionary<string, HashSet<string>>
                {
                    { EARSNetOrganisms.Staph_aureus, new HashSet<string> { "OXA", "FOX", "CIP", "LVX", "MFX", "NOR", "OFX", "RIF", "LNZ", "VAN", "TEC", "CPT" } },
                    { EARSNetOrganisms.Strep_pneumoniae, new HashSet<string> { "PEN", "OXA", "AMP", "AMX", "CTX", "CRO", "ERY", "AZM", "CLR", "CIP", "LVX", "MFX", "NOR", "OFX" } },
                    { EARSNetOrganisms.Ent_faecalis, new HashSet<string> { "AMP", "AMX", "GEH", "VAN", "TEC", "LNZ" } },
                    { EARSNetOrganisms.Ent_faecium, new HashSet<string> { "AMP", "AMX", "GEH", "VAN", "TEC", "LNZ" } },
                    { EARSNetOrganisms.Esch_coli, new HashSet<string>(s_enterobacteralesDrugs) },
                    { EARSNetOrganisms.Kleb_pneumoniae, new HashSet<string>(s_enterobacteralesDrugs) },
                    { EARSNetOrganisms.Pseud_aeruginosa, new HashSet<string> { "PIP", "TZP", "CAZ", "FEP", "CIP", "LVX", "GEN", "TOB", "AMK", "IPM", "MEM", "COL" } },
                    { EARSNetOrganisms.AcinetobacterSpecies, new HashSet<string> { "CIP", "LVX", "GEN", "TOB", "AMK", "IPM", "MEM", "COL" } }
                };

                /// <summary>
                /// True for an antibiotic of the pathogen's EARS-Net panel on an isolate from blood or
                /// cerebrospinal fluid.
                /// </summary>
                public static bool IsolateInEARSNetProtocol(string drugCode, string genusSpecies, string numericSpecimenCode)
                {
                    // The specimen test runs first. An empty code, or one equal to neither the
                    // blood nor the cerebrospinal fluid code, rejects the line whatever the drug
                    // or organism.
                    if (string.IsNullOrEmpty(numericSpecimenCode) || (numericSpecimenCode != EARSNetSpecimenTypes.Blood && numericSpecimenCode != EARSNetSpecimenTypes.CerebrospinalFluid))
                        return false;

                    // A null genusSpecies becomes the empty string, because a Dictionary lookup
                    // with a null key throws. The empty string is not a key, so the result is
                    // false. The drug code is uppercased first, so "cip" for ESCCOL on a blood
                    // isolate finds "CIP" in the Enterobacterales set and returns true.
                    return s_protocolDrugs.TryGetValue(genusSpecies ?? string.Empty, out HashSet<string> drugs) && drugs.Contains(drugCode.NullSafeUpperInvariant());
                }

                /// <summary>
                /// ReLAVRA takes bacteria (Gram positive and negative) and fungi.
                /// </summary>
                public static bool IsolateInPahoReLAVRAProtocol(TorroTec.Organism organism)
                {
                    // A null TypeString is replaced by an empty string and then compared with the
                    // type strings of the Gram positive, Gram negative and fungi groups. Only
                    // these three types pass.
                    string type = organism.TypeString ?? string.Empty;
                    return type == OrganismGroups.GramPositiveOrganisms.TypeString || type == OrganismGroups.GramNegativeOrganisms.TypeString || type == OrganismGroups.Fungi.TypeString;
                }
            }

            /// <summary>
            /// One disk result of an antibiotic: zone value, its interpretation and the disk load.
            /// </summary>
            internal class DiskDrugInfo
            {
                /// <summary>
                /// Holds one disk test's zone value, interpretation and disk load after
                /// SaveRecordset has cleaned them. Each instance later becomes its own output line,
                /// so a drug with two disk tests gives two lines.
                /// </summary>
                public DiskDrugInfo(string zoneValue, string zoneSIR, string diskLoad)
                {
                    ZoneValue = zoneValue;
                    ZoneSIR = zoneSIR;
                    DiskLoad = diskLoad;
                }

                public string ZoneValue { get; }
                public string ZoneSIR { get; }
                public string DiskLoad { get; }
            }

            /// <summary>
            /// totalSaved is passed by reference, so the caller's own counter is the one increased.
            /// SaveRecordset calls this after each line it writes.
            /// </summary>
            private static void TallyRow(ref long totalSaved)
            {
                totalSaved += 1;
            }

            /// <summary>
            /// Writes one antibiotic line in the layout of exportFormat (EARS-Net v4 for EARS-Net
            /// countries, CAESAR v3 for the others, or PAHO ReLAVRA), in the column order of
            /// ExportFields. The gradient (Etest) result comes in the three *_Zone arguments; the
            /// disk result in zoneSIR, zoneValue and diskLoad.
            /// </summary>
            private static void PrintAntibioticRecordToFile(StreamWriter fs, string exportFormat, bool earsNetCountry, string dataSource, string systemID,
                string protocolVersion, string newUpd, string surveyType, string countryCode, string labCountryCode, string carbapenemases,
                string laboratory, string patientID, string specNum, string pahoLocalIsolateNumber, string age, string organism, string unit,
                string department, string hospital, string origin, string providedOriginCode, string patSex, string sex, string birthDate,
                string admissionDate, string patientWard, string specimen, string specimenDate, string serotype, bool hashSpecimenNumber,
                string testStandard, string diskLoad, string drugCode, string gradSign, string gradSIR, string gradValue, string micSIR,
                string micSign, string micValue, string result, string zoneSIR, string zoneValue, string esbl, string pbp2a, string mecA,
                string pahoIcIc, string pahoInfectionOrigin, string fungalIdentificationMethod, string fungalIdentificationSoftwareVersion,
                string fungalGeneForIdentification, string fungalSusceptibilityTestMethod)
            {
                // Without hashing, the isolate id column carries the specimen number as read.
                string isolateId = specNum;
                // An empty specimen number is never hashed, so it stays empty in the output.
                if (hashSpecimenNumber && !string.IsNullOrEmpty(specNum))
                {
                    // The hasher is built from the laboratory code followed by the lab country
                    // code. It is created for this one line and disposed when the block ends.
                    using (var hasher = new Hashing(laboratory + labCountryCode))
                    {
                        isolateId = hasher.HashString(specNum, 20, '0');
                    }
                }

                List<string> values;
                // Both sides are coalesced to empty strings, so a null format compares like an
                // empty one rather than throwing.
                if ((exportFormat ?? "") == (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? ""))
                {
                    // Forty-three values in PAHO_Headers order. labCountryCode, not the two-letter
                    // export code, fills the Country column, and the date of birth is only filled
                    // in this layout.
                    values = new List<string> { protocolVersion, newUpd, labCountryCode, laboratory, patientID, pahoLocalIsolateNumber, isolateId, patSex, age, birthDate,
                        hospital, department, providedOriginCode, patientWard, unit, origin, admissionDate, specimenDate, specimen,
                        organism, serotype, drugCode, testStandard, diskLoad, zoneValue, zoneSIR, micSign, micValue, micSIR,
                        gradSign, gradValue, gradSIR, result, esbl, carbapenemases, pbp2a, mecA, pahoIcIc, pahoInfectionOrigin,
                        fungalIdentificationMethod, fungalIdentificationSoftwareVersion, fungalGeneForIdentification, fungalSusceptibilityTestMethod };
                }
                else
                {
                    // The record id joins the parts that identify one result line.
                    string recordId = countryCode + laboratory + isolateId + patSex + organism + specimen + specimenDate + drugCode + diskLoad;
                    // Thirty-five values in EARSNet_Headers_v4 order. The record id has no
                    // separators. For example, countryCode "EL", laboratory "LAB1", isolate "S1",
                    // sex "F", organism "ESCCOL", specimen "BLOOD", an empty date, drug "CIP" and
                    // no disk load give "ELLAB1S1FESCCOLBLOODCIP".
                    values = new List<string> { recordId, systemID, countryCode, newUpd, surveyType, specimenDate, dataSource, drugCode, age,
                        admissionDate, diskLoad, esbl, patSex, hospital, unit, isolateId, laboratory, organism, patientID, origin, carbapenemases,
                        gradSign, gradSIR, gradValue, micSign, micSIR, micValue, pbp2a, mecA, zoneSIR, zoneValue, serotype, result, specimen, testStandard };
                    // With the EARS-Net/CAESAR format, earsNetCountry is false for CAESAR
                    // countries. Inserting at index 2 shifts every later value one place to the
                    // right, so the list grows to 36 values and lines up with CAESAR_Headers_v3.
                    if (!earsNetCountry)
                    {
                        // CAESAR v3: the record type version follows the record type.
                        values.Insert(2, protocolVersion);
                    }
                }

                // The values are joined by the ToLine extension with a comma separator and written
                // as one line per call.
                fs.WriteLine(values.ToLine(","));
            }
        }
    }
}
