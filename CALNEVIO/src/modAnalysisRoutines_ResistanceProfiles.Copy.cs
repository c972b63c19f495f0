/*
 * Builds the SQLite output for resistance-profile analysis and classifies the current isolate as
 * MDR, XDR or PDR. A profile-to-description lookup is read from an existing table. Each
 * per-organism profile summary row is written through a static insert command that is created on
 * first use and then reused. A second prepared insert command for organism totals is rebuilt from
 * scratch on each call, together with its name-to-index map. The MDR/XDR/PDR routine has no
 * parameter for the isolate's results; it reads the lab drugs already loaded into
 * Globals.s_analysisCurrentLabDrugs, so those must hold the current isolate before it is called.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using TorroTec;

namespace CALNEVIO;

internal static partial class modAnalysisRoutines
{
	internal partial class ResistanceProfileRoutines
	{
		/// <summary>
		/// Returns one description per profile code, read with SELECT DISTINCT ordered by profile.
		/// Closing brackets in tableName are doubled so the name stays inside its [ ] quoting.
		/// </summary>
		public static Dictionary<string, string> GenerateProfileDescriptionDictionary(SQLiteConnection connection, string tableName)
		{
			Dictionary<string, string> profileDescriptionDictionary = new Dictionary<string, string>();
			using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT [{TorroTec.CommonFields.ResistanceProfiles.Profile}], [{TorroTec.CommonFields.ResistanceProfiles.ProfileLong}] FROM [{tableName?.Replace("]", "]]")}] ORDER BY [{TorroTec.CommonFields.ResistanceProfiles.Profile}]", connection))
			using (SQLiteDataReader reader = command.ExecuteReader())
			{
				while (reader.Read())
				{
					string profile = TorroTec.DatabaseHelper.NullSafeString(reader[TorroTec.CommonFields.ResistanceProfiles.Profile]);
					string profileLong = TorroTec.DatabaseHelper.NullSafeString(reader[TorroTec.CommonFields.ResistanceProfiles.ProfileLong]);
					// Blank profile codes are skipped. When one code appears with several
					// descriptions, the first row read wins and later rows are ignored rather than
					// throwing on a duplicate key.
					if (!string.IsNullOrWhiteSpace(profile) && !profileDescriptionDictionary.ContainsKey(profile))
					{
						profileDescriptionDictionary.Add(profile, profileLong);
					}
				}
			}
			return profileDescriptionDictionary;
		}
		/// <summary>
		/// Writes one summary row for a profile within an organism. The parameters named "previous"
		/// are the values of the profile group that has just ended.
		/// </summary>
		private static void SummarizeResistanceProfile(
			SQLiteConnection connection,
			string previousOrg,
			string previousCode1,
			string previousCode2,
			string previousCode3,
			string previousDescription1,
			string previousDescription2,
			string previousDescription3,
			string previousProfileClass,
			long numMDR,
			long numXDR,
			long numPDR,
			int previousNumMissing,
			int previousNumClassesNonsusceptible,
			int previousNumResistant,
			int nIsolatesByProfileByOrganism,
			int nPatientsByProfileByOrganism,
			string mostCommonCodes1,
			string mostCommonCodes2,
			string mostCommonCodes3,
			int[] numPatientsByProfileByColumn,
			int[] numIsolatesByProfileByColumn)
		{
			// If the organism has no records or no patients, no row is written. This check also
			// keeps the patient percentage below from dividing by zero.
			if (s_thisOrganismRecordCount != 0L && s_thisOrganismPatientCount != 0L)
			{
				// The command and its parameter map are built once and then reused for every later
				// row. Each call below rebinds values by name on that same command.
				if (s_resistanceProfileSummaryInsertCmd == null)
				{
					s_resistanceProfileSummaryInsertCmd = TorroTec.SQLite_Database.CreateInsertCommand(connection, ProfileSummaryTableName, ProfileSummaryFields, ref s_resistanceProfileSummaryParameters);
				}
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.AnalysisOutput.MacroName.ToUpperInvariant()}", s_resistanceProfileSummaryParameters, (object)Globals.Analysis.MacroName);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@ORGANISMS", s_resistanceProfileSummaryParameters, (object)previousOrg);
				// The code arguments are shifted by one. Code1 and Description1 go to the profile
				// columns, Code2 and Code3 go to CODE1/CODE2, and the descriptions map the same
				// way.
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.Profile}", s_resistanceProfileSummaryParameters, (object)previousCode1);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.ProfileLong}", s_resistanceProfileSummaryParameters, (object)previousDescription1);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@CODE1", s_resistanceProfileSummaryParameters, (object)previousCode2);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@CODE2", s_resistanceProfileSummaryParameters, (object)previousCode3);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@DESCRIPT1", s_resistanceProfileSummaryParameters, (object)previousDescription2);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@DESCRIPT2", s_resistanceProfileSummaryParameters, (object)previousDescription3);
				// The class, MDR/XDR/PDR and count parameters are bound only when this option is
				// 0. Otherwise this call does not set them.
				if (Globals.Analysis.ProfileSummaryRowVariable1 == 0)
				{
					AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.ResistanceClasses}", s_resistanceProfileSummaryParameters, (object)previousProfileClass);
					AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.MDR}", s_resistanceProfileSummaryParameters, (object)numMDR);
					AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.XDR}", s_resistanceProfileSummaryParameters, (object)numXDR);
					AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.PDR}", s_resistanceProfileSummaryParameters, (object)numPDR);
					AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.NumberMissing}", s_resistanceProfileSummaryParameters, (object)previousNumMissing);
					AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible}", s_resistanceProfileSummaryParameters, (object)previousNumClassesNonsusceptible);
					AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{TorroTec.CommonFields.ResistanceProfiles.NumberResistant}", s_resistanceProfileSummaryParameters, (object)previousNumResistant);
				}
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@NUMISOLATE", s_resistanceProfileSummaryParameters, (object)nIsolatesByProfileByOrganism);
				// The isolate percentage uses s_iterationCountOrgSelection and is rounded to one
				// decimal. For example, 7 isolates out of 30 gives 23.333…, written as 23.3.
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@PERC_ISOL", s_resistanceProfileSummaryParameters, (object)Math.Round(nIsolatesByProfileByOrganism * 100.0 / s_iterationCountOrgSelection, 1));
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@NUMPATIENT", s_resistanceProfileSummaryParameters, (object)nPatientsByProfileByOrganism);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@PERC_PAT", s_resistanceProfileSummaryParameters, (object)Math.Round(nPatientsByProfileByOrganism * 100.0 / s_thisOrganismPatientCount, 1));
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@FIRST", s_resistanceProfileSummaryParameters, (object)mostCommonCodes1);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@SECOND", s_resistanceProfileSummaryParameters, (object)mostCommonCodes2);
				AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@THIRD", s_resistanceProfileSummaryParameters, (object)mostCommonCodes3);
				// Binds 201 parameters, @COLUMN0 through @COLUMN200, so both count arrays need at
				// least 201 entries. The option chooses whether isolate counts or patient counts
				// are written.
				for (int column = 0; column <= 200; column++)
				{
					string resistanceColumnName = $"@COLUMN{column}";
					if (Globals.s_analysisOptions.ProfileSummaryByIsolate)
					{
						if (numIsolatesByProfileByColumn[column] != 0)
						{
							AddParameterByName(s_resistanceProfileSummaryInsertCmd, resistanceColumnName, s_resistanceProfileSummaryParameters, (object)numIsolatesByProfileByColumn[column]);
						}
						else
						{
							// A zero count is stored as NULL, so columns with no matches stay
							// empty in the output table.
							AddParameterByName(s_resistanceProfileSummaryInsertCmd, resistanceColumnName, s_resistanceProfileSummaryParameters, (object)DBNull.Value);
						}
					}
					else if (numPatientsByProfileByColumn[column] != 0)
					{
						AddParameterByName(s_resistanceProfileSummaryInsertCmd, resistanceColumnName, s_resistanceProfileSummaryParameters, (object)numPatientsByProfileByColumn[column]);
					}
					else
					{
						AddParameterByName(s_resistanceProfileSummaryInsertCmd, resistanceColumnName, s_resistanceProfileSummaryParameters, (object)DBNull.Value);
					}
				}
				s_resistanceProfileSummaryInsertCmd.ExecuteNonQuery();
			}
		}
		/// <summary>
		/// Builds the prepared insert for the organism-totals table: 7 fixed columns plus
		/// COLUMN0..COLUMN200, giving 208 in all. Calling it again replaces both the command and
		/// its parameter map.
		/// </summary>
		private static void GenerateResisistanceProfileOrgTotalsInsertCommand(SQLiteConnection connection)
		{
			List<string> profileOrgTotalParameters = new List<string>(7 + 200 + 1) { "ORGANISMS", TorroTec.CommonFields.ResistanceProfiles.Profile, TorroTec.CommonFields.ResistanceProfiles.ProfileLong, "NUMISOLATE", "PERC_ISOL", "NUMPATIENT", "PERC_PAT" };

			for (int x = 0; x <= 200; x++)
			{
				profileOrgTotalParameters.Add($"COLUMN{x}");
			}

			var fields = string.Join(", ", profileOrgTotalParameters.Select(f => $"[{f}]"));

			// Column names and parameter names come from the same list, so the VALUES placeholders
			// line up one-to-one with the bracketed field list.
			var profileOrgTotalParameters1 = profileOrgTotalParameters.Select(f => f.ToParameterName()).ToList();
			var parameters = string.Join(", ", profileOrgTotalParameters1);

			s_resistanceProfileOrgTotalsParameters = new Dictionary<string, int>();
			s_resistanceProfileOrgTotalsInsertCmd = new SQLiteCommand($"INSERT INTO [{s_profileOrgTotalsTableName}] ({fields}) VALUES ({parameters})", connection);

			for (int i = 0, loopTo1 = profileOrgTotalParameters.Count - 1; i <= loopTo1; i++)
			{
				// Each parameter name maps to its position in the command's Parameters collection.
				// The insertion order here must match that collection's order, or the map points
				// at the wrong parameter.
				s_resistanceProfileOrgTotalsParameters.Add(profileOrgTotalParameters1[i], i);
				s_resistanceProfileOrgTotalsInsertCmd.Parameters.Add(new SQLiteParameter(profileOrgTotalParameters1[i]));
			}

			s_resistanceProfileOrgTotalsInsertCmd.Prepare();
		}

		public partial class MDR_XDR_PDR
		{
			/// <summary>
			/// Holds the organism codes that ExpandOrganisms returns for the ECO entry. They are
			/// filled once by the static constructor and checked when choosing the category list.
			/// </summary>
			private static readonly HashSet<string> s_ecoOrganisms = new HashSet<string>();

			static MDR_XDR_PDR()
			{
				foreach (var eco in ExpandOrganisms([null, new TorroTec.Organism() { Code = "ECO" }]))
				{
					s_ecoOrganisms.Add(eco);
				}
			}

			/// <summary>
			/// Decides whether a lab drug has a usable result. The expert or raw interpretation is
			/// chosen by option, and an empty value or a bare question mark counts as no result.
			/// </summary>
			private static bool HasInterpretation(CurrentDrug labDrug)
			{
				if (Globals.s_analysisOptions.UseExpertInterpretations)
				{
					return !string.IsNullOrEmpty(labDrug.TestInterpretationExpert) && labDrug.TestInterpretationExpert != AMR_Engine.Constants.InterpretationCodes.QuestionMark;
				}
				return !string.IsNullOrEmpty(labDrug.TestInterpretationRaw) && labDrug.TestInterpretationRaw != AMR_Engine.Constants.InterpretationCodes.QuestionMark;
			}

			/// <summary>
			/// Sets mdr, xdr and pdr for one organism from the current lab drugs. All three are
			/// cleared first, so an organism that matches no branch below gets empty strings.
			/// </summary>
			public static void MdrXdrPdrECDC(TorroTec.Organism org, ref string mdr, ref string xdr, ref string pdr)
			{
				bool isStaphAureus = false;

				mdr = string.Empty;
				xdr = string.Empty;
				pdr = string.Empty;

				List<HashSet<string>> organismSpecificCategories = null;

				Dictionary<string, HashSet<string>> exceptionsForOrganism = null;

				// The tests run in a fixed order, and an organism that matches more than one takes
				// the first. For example, a kpn code uses ECO_kpn_kox even if its groups also
				// contain EBC.
				if (org.Code == "sau")
				{
					organismSpecificCategories = MDR_XDR_PDR.ResistanceDefinitions.StaphylococcusAureus;
					isStaphAureus = true;
				}
				else if (org.Code == "pae")
				{
					organismSpecificCategories = MDR_XDR_PDR.ResistanceDefinitions.PseudomonasAeruginosa;
				}
				else if (org.GenusCode == "ENT")
				{
					organismSpecificCategories = MDR_XDR_PDR.ResistanceDefinitions.EnterococcusSpp;
					exceptionsForOrganism = MDR_XDR_PDR.ResistanceDefinitions.EnterococcusSpp_Exceptions;
				}
				else if (org.Code == "kpn" || org.Code == "kox" || s_ecoOrganisms.Contains(org.Code))
				{
					organismSpecificCategories = MDR_XDR_PDR.ResistanceDefinitions.ECO_kpn_kox;
					exceptionsForOrganism = MDR_XDR_PDR.ResistanceDefinitions.Enterobacteriaceae_Exceptions;
				}
				else if (org.GenusCode == "AC-")
				{
					organismSpecificCategories = MDR_XDR_PDR.ResistanceDefinitions.AcinetobacterSpp;
				}
				else if (org.Groups.Contains("EBC"))
				{
					organismSpecificCategories = MDR_XDR_PDR.ResistanceDefinitions.Enterobacteriaceae;
					exceptionsForOrganism = MDR_XDR_PDR.ResistanceDefinitions.Enterobacteriaceae_Exceptions;
				}
				if ((organismSpecificCategories != null))
				{
					// A category is excluded only when every drug in it is an exception for the
					// organism's code or its genus code. Without an exception map, nothing is
					// excluded.
					var categoriesExcept = exceptionsForOrganism != null ? organismSpecificCategories.Where(category => category.All(categoryDrug => (exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(categoryDrug)) || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(categoryDrug)))).ToList() : new List<HashSet<string>>();

					//--the categories with at least one interpretable result for a drug that is not an exception
					int totalCategoriesTested = organismSpecificCategories.Except(categoriesExcept).Where(cat => cat.Any(categoryDrugCode => Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => exceptionsForOrganism != null ? !((exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)) || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))) : true).Where(labDrug => categoryDrugCode == s_analysisLabDrugs[labDrug.DrugNumber].DrugCode).Any(labDrug => HasInterpretation(labDrug)))).Count();

					// These interpretation codes count as nonsusceptible. When ProfileIntWithSusc
					// is off, intermediate and dose-dependent results are added, with and without
					// the question-mark suffix.
					var nonSusceptibleInterpretationCodes = new HashSet<string> { AMR_Engine.Constants.InterpretationCodes.Resistant, AMR_Engine.Constants.InterpretationCodes.Resistant + AMR_Engine.Constants.InterpretationCodes.QuestionMark, AMR_Engine.Constants.InterpretationCodes.NonSusceptible, AMR_Engine.Constants.InterpretationCodes.NonSusceptible + AMR_Engine.Constants.InterpretationCodes.QuestionMark };

					if (!Globals.s_analysisOptions.ProfileIntWithSusc)
					{
						nonSusceptibleInterpretationCodes.Add(AMR_Engine.Constants.InterpretationCodes.Intermediate);
						nonSusceptibleInterpretationCodes.Add(AMR_Engine.Constants.InterpretationCodes.Intermediate + AMR_Engine.Constants.InterpretationCodes.QuestionMark);
						nonSusceptibleInterpretationCodes.Add(AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent);
						nonSusceptibleInterpretationCodes.Add(AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent + AMR_Engine.Constants.InterpretationCodes.QuestionMark);
					}

					//--the categories that were not excluded
					var categoriesNotExcluded = organismSpecificCategories.Except(categoriesExcept);

					// Counts the remaining categories that have at least one non-exception drug
					// with a nonsusceptible resolved interpretation. As in the other counts, the
					// first entry of s_analysisCurrentLabDrugs is skipped.
					int totalColumnsNonSusc = categoriesNotExcluded.Where(cat => cat.Any(categoryDrugCode => Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => !String.IsNullOrEmpty(GetResolvedInterpretation(labDrug)) && nonSusceptibleInterpretationCodes.Contains(GetResolvedInterpretation(labDrug)) && (exceptionsForOrganism != null ? !((exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)) || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))) : true)).Any(labDrug => categoryDrugCode == s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))).Count();
					// Only nonsusceptible resolved interpretations count here, so this is the number of
					// nonsusceptible categories, compared against the full panel for PDR.
					int totalCategoriesForPdr = categoriesNotExcluded.Where(cat => cat.Any(categoryDrugCode => Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => !String.IsNullOrEmpty(GetResolvedInterpretation(labDrug)) && nonSusceptibleInterpretationCodes.Contains(GetResolvedInterpretation(labDrug)) && (exceptionsForOrganism != null ? !((exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)) || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))) : true)).Any(labDrug => categoryDrugCode == s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))).Count();

					// Counts the remaining categories in which any non-exception drug is present
					// among the current lab drugs, whatever its interpretation.
					int totalCategoriesCouldNotBeTested = categoriesNotExcluded.Where(cat => cat.Any(categoryDrugCode => Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => exceptionsForOrganism != null ? !((exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)) || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))) : true).Any(labDrug => categoryDrugCode == s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))).Count();

					//if staph aureus, cefoxitin is checked separately for MDR, separate table for this organism for alert rules
					bool foxOxaFound = false;
					if (isStaphAureus == true)
					{
						// Only for S. aureus: any OXA or FOX result that is nonsusceptible sets
						// this flag. The flag alone is enough for MDR below.
						foxOxaFound = Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => new string[] { "OXA", "FOX" }.Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)).Any(labDrug => !string.IsNullOrEmpty(GetResolvedInterpretation(labDrug)) && nonSusceptibleInterpretationCodes.Contains(GetResolvedInterpretation(labDrug)));
					}

					//--the categories that need to be tested in the organism's full panel
					int totalCategoriesToBeTested = organismSpecificCategories.Count - categoriesExcept.Count;

					// Example: a panel of 8 categories with none excluded, all 8 tested and 6
					// nonsusceptible gives MDR. Since 6 ≥ 8 − 2, it also gives TrueXDR. PDR would
					// need all 8 to be nonsusceptible.
					if (totalCategoriesTested >= 3) //--need to test minimum three categories for MDR
					{										
						// With three or more categories tested but fewer than three nonsusceptible
						// and no OXA/FOX finding, mdr stays empty rather than being marked as
						// insufficient data.
						if (totalColumnsNonSusc >= 3 | foxOxaFound)
						{
							mdr = TorroTec.CommonFields.ResistanceProfiles.MDR;

							//--XDR
							if (totalColumnsNonSusc >= 3) //--need to be nonsusceptible to all but 2 categories to be XDR
							{
								// XDR is called true only when every non-excluded category was
								// tested. Otherwise the bound is measured against the tested count
								// and gives only a possible XDR. For example, 5 of 8 tested with 3
								// nonsusceptible meets 3 ≥ 5 − 2.
								if (totalCategoriesTested == totalCategoriesToBeTested) //--true XDR
								{
									// When all categories were tested but fewer than all but two
									// are nonsusceptible, xdr and pdr stay empty; the possible-XDR
									// branch is not tried.
									if (totalColumnsNonSusc >= totalCategoriesToBeTested - 2)
									{
										xdr = TorroTec.TorroTec_Resources.Resources.TrueXDR;

										//--PDR
										if (totalCategoriesForPdr == totalCategoriesToBeTested)
										{
											pdr = TorroTec.CommonFields.ResistanceProfiles.PDR;
										}
									}
								}
								else if (totalColumnsNonSusc >= totalCategoriesTested - 2) //--possible XDR
								{
									xdr = TorroTec.TorroTec_Resources.Resources.PossibleXdr;

									//--possible PDR
									if (totalCategoriesCouldNotBeTested == totalCategoriesTested)
									{
										pdr = TorroTec.TorroTec_Resources.Resources.PossiblePdr;
									}
								}
							}
						}
					}
					else if (foxOxaFound) //--MDR but less than 3 categories tested
					{
						mdr = TorroTec.CommonFields.ResistanceProfiles.MDR;
						xdr = TorroTec.TorroTec_Resources.Resources.InsufficientData;
						pdr = TorroTec.TorroTec_Resources.Resources.InsufficientData;
					}
					else //--Insufficient data
					{
						mdr = TorroTec.TorroTec_Resources.Resources.InsufficientData;
						xdr = TorroTec.TorroTec_Resources.Resources.InsufficientData;
						pdr = TorroTec.TorroTec_Resources.Resources.InsufficientData;
					}
				}
			}

			/// <summary>
			/// Each category list holds sets of drug codes, one set per category. The exception
			/// maps are keyed by organism code or genus code and hold drug codes to leave out.
			/// </summary>
			private class ResistanceDefinitions
			{
				public static List<HashSet<string>> StaphylococcusAureus { get; private set; }

				public static List<HashSet<string>> EnterococcusSpp { get; private set; }
				public static Dictionary<string, HashSet<string>> EnterococcusSpp_Exceptions { get; private set; }

				public static List<HashSet<string>> Enterobacteriaceae { get; private set; }
				public static List<HashSet<string>> ECO_kpn_kox { get; private set; }
				public static Dictionary<string, HashSet<string>> Enterobacteriaceae_Exceptions { get; private set; }

				public static List<HashSet<string>> PseudomonasAeruginosa { get; private set; }

				public static List<HashSet<string>> AcinetobacterSpp { get; private set; }

				/// <summary>
				/// Each set below is one drug category, written as lab drug codes and compared
				/// against the DrugCode of the analysis lab drugs.
				/// </summary>
				private static readonly HashSet<string> s_ebcAminoglycosides = ["GEN", "TOB", "AMK"];
				private static readonly HashSet<string> s_ebcCefazolin = ["CZ1"];
				private static readonly HashSet<string> s_ebcCefuroxime = ["CRO", "CTX", "CTF", "CZ3"];
				private static readonly HashSet<string> s_ebcCephamycins = ["CTT"];
				private static readonly HashSet<string> s_ebcTigecycline = ["TGC"];
				private static readonly HashSet<string> s_ebcAmpicillin = ["AMP"];
				private static readonly HashSet<string> s_ebcAmoxicillinClavulanicAcid = ["AMC"];
				private static readonly HashSet<string> s_ebcAmpicillinSulbactam = ["SAM"];
				private static readonly HashSet<string> s_ebcColistin = ["CL"];
				private static readonly HashSet<string> s_ebcTetracyclines = ["DOX", "MIN", "TCY"];
			}
		}
	}
}
