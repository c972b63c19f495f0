using System;
using System.Collections.Generic;
using System.Linq;

namespace TorroTec
{
	public struct Drug
	{
		// Codes used to indicate type of test method (drug code complete)
		public enum TestCodes
		{
			/// <summary>
			/// Parsing never produces this value; it is kept for header and patient lines.
			/// </summary>
			None = -1, // For use on lines id'ed as HDR or PAT.

			Zone = 0, // Note that start index for enum is 0 by default.
			MIC = 1,
			ETest = 2,

			// Other names the callers use for the same three methods (disk/zone, MIC/dilution, Etest/gradient)
			Disk = Zone, DISK = Zone, tstDisk = Zone, DD = Zone, DiskDiffusion = Zone, Disk_Diffusion = Zone, Disc_Diffusion = Zone, NCCLS_Disk = Zone, KirbyBauer = Zone, MethodDisk = Zone,
			Mic = MIC, Micro = MIC, tstMIC = MIC, MD = MIC, NCCLS_MIC = MIC, Dilution = MIC, BrothDilution = MIC, MethodDilution = MIC, BrothMicrodilutionTest = MIC,
			Etest = ETest, ETEST = ETest, tstEtest = ETest, ET = ETest, GD = ETest, GradientDiffusion = ETest, GradientConcentrationTest = ETest,

			// Method names of the animal and national exports, on the same three slots: EARS-Vet labs test by dilution, disk
			// and agar (the third slot, whose results ED leaves out of the export); GARRARIX reports the quantitative MIC (MQ)
			// as its first method and the disk (PCR) or gradient (MQCoNS) result as its second.
			Agar = ETest, ED = ETest, MQ = MIC, PCR = Zone, MQCoNS = ETest
		}

		// Information stored in instrument_abx.ddo
		public string DrugCode;              // CALNEVIO 5 drug_code.
		public string DrugCodeCalnevio4;       // CALNEVIO 4 drug_code.		
		public string DrugCodeDisplay;       // User-visible drug_code (hopefully based on CALNEVIO 5 drug_code).
		public string DrugNameEnglish;       // Canonical/English: DrugName if no revisions; otherwise use original (untranslated) version.
		public string DrugName;              // Translated; otherwise match drug_name in ANTIBIOTICS and CE.
		public string DrugCodeComplete;      // DrugCodeCompleteCalnevioString.
		public string DrugCodeCompleteDisplay; // User-visible drugCodeComplete (based on drug_code_display).
		public string DrugNameComplete;      // DrugName or drugNameDisplayCalnevioString.
		public string DrugNameCompleteEnglish; // Canonical/English
		public string DrugClass;
		public string DrugSubClass;
		public string DrugWhoAware;
		public string DrugProfileLetter;
		public string DrugProfileClass;
		public string DrugGuideline;       	// First "word" in drug code complete; can use GetGuidelines to obtain this value.
		public TestCodes TestMethod;        // Corresponds to fifth element of DrugCodeComplete.
		public string DiskPotency;           // Whole or part of drug_code_complete.
		public float LowBreakpointDefault;
		public float HighBreakpointDefault;
		public int OldNcclsNumber;
		public int WhoListPosition;
		public string ProxyDrugNumbers;      // Numeric, and usually 2-digits, but could be more.
		public string ProxyTestMethods;      // Parallel character array of whether 'ProxyDrugNumbers' are Z (Zone), I (MIC), or E (Etest).
		public string CLSIOrder;
		public bool Human;                   // Human microbiology antibiotic?
		public bool Veterinary;              // Veterinary microbiology antibiotic?
		public bool AnimalGrowthPromoter;    // Animal growth promoter antibiotic?
		public string WhoImportance;         // WHO importance classification for food-producing animals

		// Information from LOINC (version 1.42 database: https://loinc.org/downloads/)
		//
		// This required the user to get a username from LOINC to access:
		//     https://loinc.org/download/loinc-core-answerfile-companion-files/
		// Then downloading AnswerFile_Lists_COMPONENT_TOP_20221216135006.csv
		// Then uploading AnswerFile_Lists_COMPONENT_TOP_20221216135006.csv
		//
		// In the LOINC database, they're referenced as LOINC41, LOINC46, etc.
		//
		public string LoincComponent;  // Examples: Ampicillin, Ciprofloxacin (can match DrugName if no CALNEVIO revisions).
		public string LoincGeneral;    // Examples: Ampicillin, Ciprofloxacin, Strimethoprim+Sulfamethoxazole (can match DrugNameEnglish if no CALNEVIO revisions).
		public string LoincDisk;       // Examples: Ampicillin, Cipro_5.
		public string LoincMIC;        // Examples: Ampicillin, Ciprofloxacin.
		public string LoincEtest;      // Examples: Ampicillin_C, Cipro_C.

		public void Initialize()
		{
			DrugCode = string.Empty;			// Three characters in length, unless antibiotic not standard CALNEVIO.
			DrugCodeCalnevio4 = string.Empty;
			DrugCodeDisplay = string.Empty;
			DrugNameEnglish = string.Empty;
			DrugName = string.Empty;
			DrugCodeComplete = string.Empty;
			DrugCodeCompleteDisplay = string.Empty;
			DrugNameComplete = string.Empty;
			DrugNameCompleteEnglish = string.Empty;
			DrugClass = string.Empty;
			DrugSubClass = string.Empty;
			DrugWhoAware = string.Empty;
			DrugProfileLetter = string.Empty;
			DrugProfileClass = string.Empty;
			DrugGuideline = string.Empty;
			// Matches the fallback used when parsing an unknown method letter.
			TestMethod = TestCodes.Zone;  // Z is the default TestMethod
			DiskPotency = string.Empty;
			LowBreakpointDefault = 0;
			HighBreakpointDefault = 0;
			OldNcclsNumber = 0;
			WhoListPosition = 0;
			ProxyDrugNumbers = string.Empty;  // Numeric, and usually 2-digits, but could be more.
			ProxyTestMethods = string.Empty; // Parallel character array of whether 'ProxyDrugNumbers' are Z, I, or E.
			CLSIOrder = string.Empty;
			Human = false;
			Veterinary = false;
			AnimalGrowthPromoter = false;
			WhoImportance = string.Empty;

			LoincComponent = string.Empty;
			LoincGeneral = string.Empty;
			LoincDisk = string.Empty;
			LoincMIC = string.Empty;
			LoincEtest = string.Empty;
		}
		/// <summary>
		/// Expects at least six characters, for example "AMP_ND10": characters 0-2 give the drug
		/// code "AMP", character 4 the guideline "N" (CLSI), character 5 the method "D" (Zone) and
		/// the rest the potency "10". Shorter input makes Substring throw.
		/// </summary>
		public static Drug ParseDrugCodeComplete(string TheDrugCodeComplete, string TheDrugNameComplete)
		{
			// new Drug() leaves every string null, so Initialize must run before any field is set
			// to get empty strings instead.
			Drug locDrug = new Drug();
			locDrug.Initialize();

			locDrug.DrugCode = TheDrugCodeComplete.Substring(0, 3);

			string locGuideline = TheDrugCodeComplete.Substring(4, 1);
			locDrug.DrugGuideline = GetGuidelines(ref locGuideline);

			// Any letter other than D, M or E falls back to Zone, the same default Initialize
			// sets, so TestMethod is never None here.
			switch (TheDrugCodeComplete.Substring(5, 1).NullSafeUpperInvariant())
			{
				case "D":
					locDrug.TestMethod = TestCodes.Zone;
					break;
				case "M":
					locDrug.TestMethod = TestCodes.MIC;
					break;
				case "E":
					locDrug.TestMethod = TestCodes.ETest;
					break;
				default:
					locDrug.TestMethod = TestCodes.Zone;
					break;
			}

			// When a name is given, the potency comes only from its fifth underscore field and the
			// code's trailing characters are ignored.
			if (!string.IsNullOrEmpty(TheDrugNameComplete))
			{
				string[] locArrayDelimitedLine = { };

				int locInt = 0;
				Misc.ParseDelimitedLine(TheDrugNameComplete, "_", true, ref locInt, ref locArrayDelimitedLine, 5, true);

				// Field 1 is taken as the English name; it is also the lookup key for the
				// translated DrugName.
				locDrug.DrugNameEnglish = locArrayDelimitedLine[1];
				locDrug.DrugName = DynamicTranslator.Antibiotic(locDrug.DrugNameEnglish);

				if (locArrayDelimitedLine.Length - 1 >= 4)
				{
					locDrug.DiskPotency = locArrayDelimitedLine[4];
				}
			}
			else
			{
				locDrug.DiskPotency = TheDrugCodeComplete.Substring(6);
			}

			return locDrug;
		}

		/// <summary>
		/// Split out the guidelines from the "guidelines + potency" element, which serves as a preamble to the CALNEVIO drug code in all datafiles.
		/// </summary>
		/// <param name="locGuidelines"></param>
		/// <returns></returns>
		public static string GetGuidelines(ref String locGuidelines)
		{
			int locInt;
			string locGuidelinesTrunc;

			// A single letter is a guideline code; an unknown letter gives an empty string rather
			// than an error.
			if (locGuidelines.Length == 1)
			{
				switch (locGuidelines)
				{
					case "N":
						{
							locGuidelinesTrunc = "CLSI";

							break;
						}
					case "E":
						{
							locGuidelinesTrunc = "EUCAST";

							break;
						}

					case "F":
						{
							locGuidelinesTrunc = "SFM";

							break;
						}

					case "S":
						{
							locGuidelinesTrunc = "SRGA";

							break;
						}

					case "D":
						{
							locGuidelinesTrunc = "DIN";

							break;
						}

					case "B":
						{
							locGuidelinesTrunc = "BSAC";

							break;
						}

					case "T":
						{
							locGuidelinesTrunc = "NEO";

							break;
						}

					case "A":
						{
							locGuidelinesTrunc = "AFA";

							break;
						}

					case "O":
						{
							locGuidelinesTrunc = "OTHER";

							break;
						}

					default:
						{
							locGuidelinesTrunc = string.Empty;

							break;
						}
				}
			}
			else
			{
				// Longer values keep only the first word, so "EUCAST 2020" becomes "EUCAST".
				locInt = locGuidelines.IndexOf(" ");
				if (locInt != -1)
				{
					locGuidelinesTrunc = locGuidelines.Substring(0, locInt);
				}
				else
				{
					locGuidelinesTrunc = locGuidelines;
				}

				// Compared case-insensitively, so this long form gives the same "NEO" as the
				// letter code T.
				if (locGuidelinesTrunc.NullSafeUpperInvariant() == "NEOSENSITABS-DK")
				{
					locGuidelinesTrunc = "NEO";
				}
			}

			return locGuidelinesTrunc;
		}

		/// <summary>
		/// Prefers MIC, then Zone, then ETest. OrderBy is stable, so among equal methods the
		/// earliest entry in the list wins. An empty list makes First throw.
		/// </summary>
		public static Drug GetPreferedDrug(List<Drug> allTestedDrugsForThisAbx)
		{
			return allTestedDrugsForThisAbx.OrderBy(d =>
			{
				switch (d.TestMethod)
				{
					case TestCodes.MIC: return 0;
					case TestCodes.Zone: return 1;
					case TestCodes.ETest: return 2;
					default: return 3;
				}
			}).First();
		}
	}
}
