/*
 * Builds the allowed values, or a block of help text, for one data field and hands the result to a
 * list box and, when one is given, a grid. UpdateValueList chooses a source from the field name.
 * Dates, antibiotics and a few text fields get descriptive lines. Fixed fields get built-in code
 * pairs, and location fields read global arrays. Other fields come from code libraries or from
 * user codes read from the laboratory configuration through RetrieveUserCodes. Entries are a code,
 * a tab and a description, while help lines start with a space or are blank separators. Specimen
 * type and organism lists are cached in static fields shared between calls, and the returned flag
 * tells callers whether the entries form a pick list or describe free text.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;
using DictionaryEntry = TorroTec.DictionaryInfoEntry;

namespace CALNEVIO { 
    static partial class modConfigurationRoutines
{
 // The form without a grid: the VB optional ByRef DataGrid is then an unused temporary.
	public static bool UpdateValueList(ref int TheFieldNumber, ref DataField[] TheDataFields, ref string ListVariable, ref string VariableType, ref string VariableDescription, ListBox ListControl, string ListLengthSelection, ref int MaxTextLength, ref string SourceType, ref bool SetBreakpoints, ref string TheCurrentOrganismForSerotype, List<string> AdditionalEARSNetCAESAR_Values = null) {
		// A local null grid is passed by reference, so the full overload finds no grid and skips
		// all grid work; UseGroupList keeps its default of false.
		DoubleBufferedDataGridView noDataGrid = null;
		return UpdateValueList(ref TheFieldNumber, ref TheDataFields, ref ListVariable, ref VariableType, ref VariableDescription, ListControl, ListLengthSelection, ref MaxTextLength, ref SourceType, ref SetBreakpoints, ref TheCurrentOrganismForSerotype, AdditionalEARSNetCAESAR_Values, ref noDataGrid);
	}

 // bool flag - true= entries are valid values; false=free text
	public static bool UpdateValueList(ref int TheFieldNumber, ref DataField[] TheDataFields, ref string ListVariable, ref string VariableType, ref string VariableDescription, ListBox ListControl, string ListLengthSelection, ref int MaxTextLength, ref string SourceType, ref bool SetBreakpoints, ref string TheCurrentOrganismForSerotype, List<string> AdditionalEARSNetCAESAR_Values, ref DoubleBufferedDataGridView DataGrid, bool UseGroupList = false) {
		// Any exception goes to the system error handler and the method then returns false, the
		// same value as for free text; a control not yet reached when the failure happens keeps
		// its previous contents.
		try {
			int i;
			string OrgCode, OrgValue;
			// Starts empty; each branch that reads user codes replaces it with a one-slot array
			// before calling RetrieveUserCodes, so slot 0 is a placeholder and real entries start
			// at index 1.
			var KeyValues = new DictionaryEntry[] { };
string taxLanguage;
			var TheValueList = new List<string>();
			// Stays true for pick lists; only the help-text branches (dates, antibiotics, patient
			// ID, age and the user-code fallbacks) set it to false.
			bool EntryIsList = true;
string Key;
int N;
			
// add additional values (if any are passed in)
			if (AdditionalEARSNetCAESAR_Values != null) {
				// Extra values go first, ahead of every entry built below, including help-text
				// lines when the field turns out to be free text.
				TheValueList.AddRange((IEnumerable<string>)AdditionalEARSNetCAESAR_Values); // add the additional EARSS/NetCAESAR values, if any
			}
			// Every name comparison coalesces null to an empty string, so a null field name or
			// type compares equal to an empty constant instead of throwing.
			if ((VariableType ?? "") == (FieldTypes.Date_ ?? "")) {
				TheValueList.Add("");
				TheValueList.Add(" " + VariableDescription);
				TheValueList.Add("");
				TheValueList.Add(" " + ListVariable);
				// Only the date of birth field gets the extra line showing how age is derived from
				// specimen date and date of birth.
				if ((ListVariable ?? "") == (CommonFields.Origin.DateOfBirth ?? "")) {
					TheValueList.Add("");
					TheValueList.Add(" [" + Resources.Age + "] = [" + Resources.SpecimenDate + "] - [" + Resources.DateOfBirth + "]");
				}
				EntryIsList = false;
			} else if (Misc.IsAntibioticField(ListVariable)) {
				TheValueList.Add("");
				TheValueList.Add(" " + VariableDescription);
				TheValueList.Add("");
				string DrugGenericCode = "", DrugType = "", DrugPair ="";
				// The three drug detail strings filled by reference are not read again here; only
				// the returned display text is added.
				TheValueList.Add(" " + GetDrugCodeCompleteDisplayFromCalnevioCodeComplete(ref ListVariable, ref DrugGenericCode, ref DrugType, ref DrugPair));
				TheValueList.Add("");
				TheValueList.Add(" " + Resources.Maximum + ":  " + MaxTextLength.ToString() + " " + Resources.Characters);
				EntryIsList = false;
			} else {
				// Cases written with a when clause compare against field-name constants at run
				// time, so their order decides which case wins if two constants hold the same
				// text.
				switch (ListVariable ?? "") {
				
				// Patient ID is free text; the maximum-length line and its blank separator are
				// added only when MaxTextLength is nonzero, so zero means no limit is shown.
				case var @case when @case == (CommonFields.Origin.PatientID ?? ""):
					TheValueList.Add(string.Empty);
					TheValueList.Add(" " + VariableDescription);
					TheValueList.Add(string.Empty);
					TheValueList.Add(" " + ListVariable);
					TheValueList.Add(string.Empty);
					if (MaxTextLength != 0) {
						TheValueList.Add(" " + Resources.Maximum + ":  " + MaxTextLength.ToString() + " " + Resources.Characters);
						TheValueList.Add(string.Empty);
					}
					TheValueList.Add(Resources.YouCanAlsoEnterResultsForQualityControlStrains);
					EntryIsList = false;
					break;
				// The hidden origin field gets four fixed one-letter codes with translated names.
				case var @case when @case == (CommonFields.Hidden.Origin ?? ""):
					TheValueList.Add("h\t" + Resources.Human);
					TheValueList.Add("a\t" + Resources.Animal);
					TheValueList.Add("f\t" + Resources.Food);
					TheValueList.Add("e\t" + Resources.Environment);
					break;
				// Age is free text; the help lists the accepted forms, plain numbers for years and
				// the m, d and w suffixes for months, days and weeks, with the upper value of each
				// range.
				case var @case when @case == (CommonFields.Origin.Age ?? ""):
					TheValueList.Add("");
					TheValueList.Add("  " + Resources.Age);
					TheValueList.Add("");
					TheValueList.Add("  " + Resources.Years + ":   1,2,3,...");
					TheValueList.Add("  " + Resources.Months + ":  1m,2m,3m,...,11m");
					TheValueList.Add("  " + Resources.Days + ":    1d,2d,3d,...,30d");
					TheValueList.Add("  " + Resources.Weeks + ":   1w,2w,3w,...,51w");
					TheValueList.Add("");
					TheValueList.Add("  [" + Resources.Age + "] = [" + Resources.SpecimenDate + "] - [" + Resources.DateOfBirth + "]");
					EntryIsList = false;
					break;
				// Sex is still a pick list even though it starts with blank and heading lines;
				// those lines reach the controls together with the four codes.
				case var @case when @case == (CommonFields.Origin.Sex ?? ""):
					TheValueList.Add("");
					TheValueList.Add("  " + Resources.Sex);
					TheValueList.Add("");
					TheValueList.Add("f\t" + Resources.Female);
					TheValueList.Add("m\t" + Resources.Male);
					TheValueList.Add("o\t" + Resources.Other);
					TheValueList.Add("u\t" + Resources.Unknown);
					break;
				case var @case when @case == (CommonFields.Location.Ward ?? ""):
					{
						// UBound returns the highest index, and the loop starts at 1, so slot 0 is
						// never read; for an array of five elements UBound is 4 and entries 1 to 4
						// are listed.
						N = Information.UBound(Globals.s_locations, 1);
						for (i = 1; i <= N; i++)
						{
							TheValueList.Add(Globals.s_locations[i].LocationCode.Trim() + "\t" + Globals.s_locations[i].LocationName);
						}

						break;
					}
				case var @case when @case == (CommonFields.Location.Institution ?? ""):
					{
						N = Information.UBound(Globals.s_institutions, 1);
						for (i = 1; i <= N; i++)
						{
							// Institution codes are converted with ToString and not trimmed,
							// unlike ward codes above.
							TheValueList.Add(Globals.s_institutions[i].Code.ToString() + "\t" + Globals.s_institutions[i].Text);
						}

						break;
					}
				case var @case when @case == (CommonFields.Location.Department ?? ""):
					{
						N = Information.UBound(Globals.s_departments, 1);
						for (i = 1; i <= N; i++)
						{
							TheValueList.Add(Globals.s_departments[i].Code.ToString() + "\t" + Globals.s_departments[i].TextDisplay);
						}

						break;
					}
				case var @case when @case == (CommonFields.Location.WardType ?? ""):
					{
						// Source type picks the location type list: HUMAN, ANIMAL and FOOD have
						// their own lists, and any other value, null included, gets the default
						// list.
						switch (SourceType ?? "")
						{
							case "HUMAN":
								{
									CodeListLibrary.AddCodesToValueList(LocationTypes.Human(Globals.s_applicationCodePath), TheValueList);
									break;
								}
							case "ANIMAL":
								{
									CodeListLibrary.AddCodesToValueList(LocationTypes.Animal(Globals.s_applicationCodePath), TheValueList);
									break;
								}
							case "FOOD":
								{
									CodeListLibrary.AddCodesToValueList(LocationTypes.Food(Globals.s_applicationCodePath), TheValueList);
									break;
								}
							default:
								{
									CodeListLibrary.AddCodesToValueList(LocationTypes.DefaultList(Globals.s_applicationCodePath), TheValueList);
									break;
								}
						}

						break;
					}

				case var @case when @case == (VetFields.AnimalSpecies ?? ""):
					{
						// The group list takes precedence over ListLengthSelection; an unmatched
						// or null selection falls through to the full default species list.
						if (UseGroupList)
						{
							CodeListLibrary.AddCodesToValueList(AnimalSpeciesGroup.DefaultList(Globals.s_applicationCodePath), TheValueList);
						}
						else if ((ListLengthSelection ?? "") == (Resources.Aerial ?? ""))
						{
							CodeListLibrary.AddCodesToValueList(AnimalSpecies.AerialList(Globals.s_applicationCodePath), TheValueList);
						}
						else if ((ListLengthSelection ?? "") == (Resources.Aquatic ?? ""))
						{
							CodeListLibrary.AddCodesToValueList(AnimalSpecies.AquaticList(Globals.s_applicationCodePath), TheValueList);
						}
						else if ((ListLengthSelection ?? "") == (Resources.Terrestrial ?? ""))
						{
							CodeListLibrary.AddCodesToValueList(AnimalSpecies.TerrestrialList(Globals.s_applicationCodePath), TheValueList);
						}
						else
						{
							CodeListLibrary.AddCodesToValueList(AnimalSpecies.DefaultList(Globals.s_applicationCodePath, true), TheValueList);
						}

						break;
					}
				// Three field names share the animal type list.
				case var @case when @case == (VetFields.AnimalType ?? ""):
				case "TYPE_ORIG":
				case "CATEGORY":
					{
						CodeListLibrary.AddCodesToValueList(AnimalTypes.DefaultList(Globals.s_applicationCodePath), TheValueList);
						break;
					}

				case "FOOD_CAT":
					{
						// The configuration file name is copied into a local because C# cannot
						// pass a property by reference; it is written back afterwards, so any
						// change RetrieveUserCodes makes to it is kept.
						KeyValues = new DictionaryEntry[1];
						var _tempConfigFilename = Globals.Laboratory.ConfigurationFile;
						bool tempFlag1 = true;
						bool tempFlag2 = false;
						RetrieveUserCodes(ref TheFieldNumber, ref TheDataFields, ref Globals.s_applicationConfigPath, ref _tempConfigFilename, ref KeyValues, ref tempFlag1, ref tempFlag2);
						Globals.Laboratory.ConfigurationFile = _tempConfigFilename;
						// Unlike the default case, this loop has no fallback: if no codes come
						// back, UBound stays 0, nothing is added, and the field still counts as a
						// list.
						N = Information.UBound(KeyValues, 1);
						for (i = 1; i <= N; i++)
						{
							TheValueList.Add(KeyValues[i].DictCalnevioCode.Trim() + "\t" + KeyValues[i].DictFullText);
						}

						break;
					}
				case var @case when @case == (VetFields.MarketCategory ?? ""):
					{
						CodeListLibrary.AddCodesToValueList(MarketCategories.DefaultList(Globals.s_applicationCodePath), TheValueList);
						break;
					}

				case "SEX_CATEG":
					{
						CodeListLibrary.AddCodesToValueList(SexCategories.DefaultList(Globals.s_applicationCodePath), TheValueList);
						break;
					}

				case var @case when @case == (CommonFields.Origin.PatientType ?? ""):
					{
						// There is no FOOD case here, so food sources and every other value get
						// the default patient type list.
						switch (SourceType ?? "")
						{
							case "HUMAN":
								{
									CodeListLibrary.AddCodesToValueList(PatientTypes.Human, TheValueList);
									break;
								}
							case "ANIMAL":
								{
									CodeListLibrary.AddCodesToValueList(PatientTypes.Animal, TheValueList);
									break;
								}
							default:
								{
									CodeListLibrary.AddCodesToValueList(PatientTypes.DefaultList, TheValueList);
									break;
								}
						}

						break;
					}
				case var @case when @case == (CommonFields.Specimen.SpecimenType ?? ""):
					{
						// The GLASS specimen cache is rebuilt only when it is empty or the
						// specimen language has changed; the source type of the current call is
						// passed when rebuilding but is not part of the cache check.
						if ((ListLengthSelection ?? "") == "GLASS")
						{
							if (s_glassSpecTypeList.Count == 0 || (s_glassSpecTypeListLanguage ?? "") != (SpecimenTranslator.SpecimenLanguage ?? ""))
							{
								s_glassSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;
								s_glassSpecTypeList = SpecimenTranslator.FilterSpecimenTypes(Globals.s_specimens, SourceType, false, true);
							}

							TheValueList.AddRange(s_glassSpecTypeList);
						}
						else if ((ListLengthSelection ?? "") == "Short")
						{
							// The short list is rebuilt when it is empty, when no source type is
							// cached, or when the source type or language differs from the last
							// build, so switching between human and animal sources rebuilds it.
							if (s_shortSpecTypeList.Count == 0 || string.IsNullOrEmpty(s_shortSpecTypeListSourceType) || (s_shortSpecTypeListSourceType ?? "") != (SourceType ?? "") || (s_shortSpecTypeListLanguage ?? "") != (SpecimenTranslator.SpecimenLanguage ?? ""))
							{
								s_shortSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;
								s_shortSpecTypeListSourceType = SourceType;
								s_shortSpecTypeList = SpecimenTranslator.FilterSpecimenTypes(Globals.s_specimens, SourceType, true, false);
							}

							TheValueList.AddRange(s_shortSpecTypeList);
						}
						else
						{
							// Same cache rule as the short list, filtered with both flags false to
							// give the standard list.
							if (s_standardSpecTypeList.Count == 0 || string.IsNullOrEmpty(s_standardSpecTypeListSourceType) || (s_standardSpecTypeListSourceType ?? "") != (SourceType ?? "") || (s_standardSpecTypeListLanguage ?? "") != (SpecimenTranslator.SpecimenLanguage ?? ""))
							{
								s_standardSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;
								s_standardSpecTypeListSourceType = SourceType;
								s_standardSpecTypeList = SpecimenTranslator.FilterSpecimenTypes(Globals.s_specimens, SourceType, false, false);
							}

							TheValueList.AddRange(s_standardSpecTypeList);
						}
						break;
					}
				case var @case when @case == (CommonFields.Specimen.Reason ?? ""):
					{
						CodeListLibrary.AddCodesToValueList(SpecimenReasons.DefaultList(Globals.s_applicationCodePath), TheValueList);
						break;
					}
				case var @case when @case == (CommonFields.Microbiology.Organism ?? ""):
					{
						
						// Three spellings of the selection all request the extended list built
						// from the full organism table.
						if ((ListLengthSelection ?? "") == "True" || (ListLengthSelection ?? "") == "Extended" || (ListLengthSelection ?? "") == "1")
						{
							// Rebuilt only when empty or when the organism language changed; Clear
							// runs first so a rebuild does not append a second copy.
							if (s_extendedOrganismList.Count == 0 || (s_extendedOrganismListLanguage ?? "") != (DynamicTranslator.OrganismsLanguage ?? ""))
							{
								s_extendedOrganismList.Clear();
								s_extendedOrganismListLanguage = DynamicTranslator.OrganismsLanguage;
								taxLanguage = string.Empty;
								// No "limit" criteria used for extended list
								foreach (DataRow row in Globals.s_allOrganismsTable.Rows)
								{
									OrgCode = DatabaseHelper.NullSafeString(row["ORG"]);
									// When a row names a replacement, the replacement code is
									// listed in place of the row's own code; a row with ORG x and
									// REPLACED_BY y appears as y, a tab and the translated name.
									Key = DatabaseHelper.NullSafeString(row["REPLACED_BY"]);
									if (!string.IsNullOrEmpty(Key))
									{
										OrgCode = Key;
									}
									// The name is read from the column named by the organism field
									// constant and then passed through the organism translator.
									OrgValue = DatabaseHelper.NullSafeString(row[CommonFields.Microbiology.Organism]);
									if ((taxLanguage ?? "") == "Chinese, Simplified")
									{										
										s_extendedOrganismList.Add(string.Format("{1}{0}{2}{0}{3}", "\t", OrgCode.Trim(), OrgValue, DynamicTranslator.Organism(OrgValue)));
									}
									else
									{
										s_extendedOrganismList.Add(string.Format("{1}{0}{2}", "\t", OrgCode.Trim(), DynamicTranslator.Organism(OrgValue)));
									}
								}
							}

							TheValueList.AddRange(s_extendedOrganismList);
						}
						else if ((ListLengthSelection ?? "") == "GLASS")
						{
							// The GLASS list is nine fixed codes whose names go through the
							// translator, so only the language check triggers a rebuild.
							if (s_glassOrganismList.Count == 0 || (s_glassOrganismsListLanguage ?? "") != (DynamicTranslator.OrganismsLanguage ?? ""))
							{
								s_glassOrganismList.Clear();
								s_glassOrganismsListLanguage = DynamicTranslator.OrganismsLanguage;
								// These are the organisms in the GLASS list
								s_glassOrganismList.Add("ac-" + "\t" + DynamicTranslator.Organism("Acinetobacter sp."));
								s_glassOrganismList.Add("eco" + "\t" + DynamicTranslator.Organism("Escherichia coli"));
								s_glassOrganismList.Add("kpn" + "\t" + DynamicTranslator.Organism("Klebsiella pneumoniae"));
								s_glassOrganismList.Add("ngo" + "\t" + DynamicTranslator.Organism("Neisseria gonorrhoeae"));
								s_glassOrganismList.Add("sal" + "\t" + DynamicTranslator.Organism("Salmonella sp."));
								s_glassOrganismList.Add("shi" + "\t" + DynamicTranslator.Organism("Shigella sp."));
								s_glassOrganismList.Add("sau" + "\t" + DynamicTranslator.Organism("Staphylococcus aureus"));
								s_glassOrganismList.Add("spn" + "\t" + DynamicTranslator.Organism("Streptococcus pneumoniae"));
								s_glassOrganismList.Add("xxx" + "\t" + DynamicTranslator.Organism("No growth"));
							}

							TheValueList.AddRange(s_glassOrganismList);
						}
						else
						{
							// Built from the common organisms collection; with N as Count minus 1
							// and i starting at 1, a collection of ten items yields entries 1 to 9
							// and skips index 0.
							if (s_standardOrganismList.Count == 0 || (s_standardOrganismListLanguage ?? "") != (DynamicTranslator.OrganismsLanguage ?? ""))
							{
								s_standardOrganismList.Clear();
								s_standardOrganismListLanguage = DynamicTranslator.OrganismsLanguage;
								N = Globals.s_commonOrganisms.Count() - 1;
								for (i = 1; i <= N; i++)
								{
									// Both the code and the translated name are trimmed before
									// they are joined with a tab.
									var item = string.Format("{1}{0}{2}", "\t", Globals.s_commonOrganisms[i].Code.Trim(), DynamicTranslator.Organism(Globals.s_commonOrganisms[i].Name).Trim());
									s_standardOrganismList.Add(item);
								}
							}

							TheValueList.AddRange(s_standardOrganismList);
						}
						break;
					}
				case "ORGANISMGROUPS":
					{
						// SetBreakpoints chooses the shorter group list meant for breakpoint setup
						// over the full list.
						if (SetBreakpoints)
						{
							TheValueList.AddRange(OrganismGroupsForBreakpoints.ToArray());
						}
						else
						{
							TheValueList.AddRange(OrganismGroupsFullList.ToArray());
						}

						break;
					}

				case var @case when @case == (CommonFields.Hidden.OrganismType ?? ""):
					{
						CodeListLibrary.AddCodesToValueList(OrganismTypeCodes.DefaultList, TheValueList);
						break;
					}

				// These test fields share one layout: a blank line, a translated heading chosen by
				// the name, another blank line, then the positive and negative codes.
				case var case1 when case1 == (CommonFields.Microbiology.MRSA ?? ""):
				case var case2 when case2 == (CommonFields.Microbiology.MrsaScreeningTest ?? ""):
				case var case3 when case3 == (CommonFields.Microbiology.VRE ?? ""):
				case var case4 when case4 == (CommonFields.Microbiology.InducibleClindamycinResistance ?? ""):
				case var case5 when case5 == (CommonFields.Microbiology.MecA_PCR ?? ""):
				case var case6 when case6 == (CommonFields.Microbiology.MecC_PCR ?? ""):
				case var case7 when case7 == (CommonFields.Microbiology.BetaLactamase ?? ""):
				case var case8 when case8 == (CommonFields.Microbiology.ESBL ?? ""):
				case "OXA_SCREEN":
				case "MLS_DTEST":
				case "DTEST_ERY":
				case "PBP2A_AGGL":
				case var case9 when case9 == (CommonFields.Microbiology.CarbapenemResistance ?? ""):
				case var case10 when case10 == (CommonFields.Microbiology.AmpC ?? ""):
					{
						TheValueList.Add("");
						switch (ListVariable ?? "")
						{
							case var @case when @case == (CommonFields.Microbiology.BetaLactamase ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("Beta-lactamase"));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.ESBL ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField(CommonFields.Microbiology.ESBL));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.MRSA ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("MRSA"));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.MrsaScreeningTest ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("MRSA screening test"));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.VRE ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("VRE"));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.InducibleClindamycinResistance ?? ""):
							// The two D-test names share the inducible clindamycin resistance
							// heading with the main field.
							case "MLS_DTEST":
							case "DTEST_ERY":
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("Inducible clindamycin resistance"));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.MecA_PCR ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("PCR for mecA"));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.MecC_PCR ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("PCR for mecC"));
									break;
								}
							case "PBP2A_AGGL":
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("PBP2a latex agglutination"));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.CarbapenemResistance ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("Carbapenem resistance"));
									break;
								}
							case var @case when @case == (CommonFields.Microbiology.AmpC ?? ""):
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("AmpC production"));
									break;
								}
							case "OXA_SCREEN":
								{
									TheValueList.Add("  " + DynamicTranslator.DataField("Oxacillin screen test"));
									break;
								}
						}

						TheValueList.Add("");
						// The codes are the plus and minus signs, each followed by a tab and the
						// translated word.
						TheValueList.Add("+\t" + Resources.Positive);
						TheValueList.Add("-\t" + Resources.Negative);
						break;
					}

				case "EARSS_HOSP":
					{
						// Codes are the laboratory code followed by a letter from A to J, then
						// three entries holding a single dot, then the X code labelled unknown;
						// all but the last have an empty description after the tab.
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "A\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "B\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "C\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "D\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "E\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "F\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "G\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "H\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "I\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "J\t");
						TheValueList.Add(".\t");
						TheValueList.Add(".\t");
						TheValueList.Add(".\t");
						TheValueList.Add(Globals.Laboratory.LaboratoryCode + "X\t" + Resources.Unknown);
						break;
					}

				case var @case when @case == (CommonFields.Microbiology.Serotype ?? ""):
					{
						KeyValues = new DictionaryEntry[1];
						// A field whose code list type is TABLE is filled like a user-defined
						// list; this read assumes TheFieldNumber is a valid index into
						// TheDataFields with a CodeList set, otherwise the exception goes to the
						// handler.
						if ((TheDataFields[TheFieldNumber].CodeList.DictListType ?? "") == "TABLE")
						{
							KeyValues = new DictionaryEntry[1];
							var _tempConfigFilename = Globals.Laboratory.ConfigurationFile;
							bool tempFlag1 = true;
							bool tempFlag2 = false;
							RetrieveUserCodes(ref TheFieldNumber, ref TheDataFields, ref Globals.s_applicationConfigPath, ref _tempConfigFilename, ref KeyValues, ref tempFlag1, ref tempFlag2);
							Globals.Laboratory.ConfigurationFile = _tempConfigFilename;
							// If RetrieveUserCodes leaves the one-slot array unchanged, UBound is
							// 0 and the field falls back to free-text help.
							if (Information.UBound(KeyValues, 1) != 0)
							{
								N = Information.UBound(KeyValues, 1);
								for (i = 1; i <= N; i++)
								{
									TheValueList.Add(KeyValues[i].DictCalnevioCode.Trim() + "\t" + KeyValues[i].DictFullText);
								}
							}
							else
							{
								TheValueList.Add("");
								TheValueList.Add(" " + VariableDescription);
								TheValueList.Add("");
								TheValueList.Add(" " + ListVariable);
								TheValueList.Add("");
								if (MaxTextLength != 0)
								{
									TheValueList.Add(" " + Resources.Maximum + ":  " + MaxTextLength.ToString() + " " + Resources.Characters);
								}
								EntryIsList = false;
							}
						}
						else
						{
							var _tempConfigFilename = Globals.Laboratory.ConfigurationFile;
							bool tempFlag1 = true;
							bool tempFlag2 = false;
							RetrieveUserCodes(ref TheFieldNumber, ref TheDataFields, ref Globals.s_applicationConfigPath, ref _tempConfigFilename, ref KeyValues, ref tempFlag1, ref tempFlag2);
							Globals.Laboratory.ConfigurationFile = _tempConfigFilename;
							if (Information.UBound(KeyValues, 1) != 0)
							{
								// For other list types the serotypes are filtered by the organism
								// currently being entered, matched against each entry's
								// DictFullText.
								string tempOrgCode = TheCurrentOrganismForSerotype;
								IEnumerable<DictionaryEntry> serotypeCodes;
								var currentOrganism = new Organism() { Code = tempOrgCode };
								// MatchOrganism fills in the organism by reference; its result
								// gates the genus and E. coli branches, while the empty-code and
								// exact-code branches do not use it.
								bool organismFound = CodeLookup.MatchOrganism(ref currentOrganism, Globals.s_allOrganismsTable);

								// All organism codes that belong to E. coli
								var ecoliOrganisms = new Organism[2];
								ecoliOrganisms[1] = new Organism() { Code = "ECO" };
								var ecoliCodes = new HashSet<string>();
								foreach (string expandedCode in modAnalysisRoutines.ExpandOrganisms(ecoliOrganisms))
								{
									ecoliCodes.Add(expandedCode);
								}

								if (string.IsNullOrWhiteSpace(tempOrgCode))
								{
									// With no current organism every serotype is offered; Skip(1)
									// drops the placeholder slot 0.
									serotypeCodes = KeyValues.Skip(1);
								}
								else if (tempOrgCode == "shi")
								{
									// The lowercase Shigella genus code offers serotypes tagged
									// with any of four species codes; the comparison is exact and
									// case-sensitive.
									var shigellaSpeciesWithSerotypes = new HashSet<string>() { "sha", "shb", "shc", "shd" };
									serotypeCodes = KeyValues.Skip(1).Where(code => shigellaSpeciesWithSerotypes.Contains(code.DictFullText));
								}
								else if (organismFound && currentOrganism.GenusCode == "SAL")
								{
									// Any organism found with genus code SAL uses the serotypes
									// tagged sal, so one set serves every Salmonella code.
									serotypeCodes = KeyValues.Skip(1).Where(code => code.DictFullText == "sal");
								}
								else if (organismFound && ecoliCodes.Contains(tempOrgCode))
								{
									// Any code in the expanded E. coli set uses the serotypes
									// tagged eco.
									serotypeCodes = KeyValues.Skip(1).Where(code => code.DictFullText == "eco");
								}
								else
								{
									// Otherwise only entries tagged with exactly the current
									// organism code are kept; when none match, the list is empty
									// but EntryIsList stays true.
									serotypeCodes = KeyValues.Skip(1).Where(code => (code.DictFullText ?? "") == (tempOrgCode ?? ""));
								}

								// Serotypes are sorted by code with the default string comparer
								// and added as a code and a tab with no description.
								foreach (DictionaryEntry serotype in serotypeCodes.OrderBy(sero => sero.DictCalnevioCode))
								{
									TheValueList.Add(serotype.DictCalnevioCode.Trim() + "\t");
								}
							}
							else
							{
								TheValueList.Add(string.Empty);
								TheValueList.Add(" " + VariableDescription);
								TheValueList.Add(string.Empty);
								TheValueList.Add(" " + ListVariable);
								TheValueList.Add(string.Empty);
								if (MaxTextLength != 0)
								{
									TheValueList.Add(" " + Resources.Maximum + ":  " + MaxTextLength.ToString() + " " + Resources.Characters);
								}
								EntryIsList = false;
							}
						}

						break;
					}

				// user-defined code lists
				default:
					{
						// User-defined fields read their codes from the laboratory configuration;
						// with no entries beyond slot 0 they fall back to free-text help.
						KeyValues = new DictionaryEntry[1];
						var _tempConfigFilename = Globals.Laboratory.ConfigurationFile;
						bool tempFlag1 = true;
						bool tempFlag2 = false;
						RetrieveUserCodes(ref TheFieldNumber, ref TheDataFields, ref Globals.s_applicationConfigPath, ref _tempConfigFilename, ref KeyValues, ref tempFlag1, ref tempFlag2);
						Globals.Laboratory.ConfigurationFile = _tempConfigFilename;
						if (Information.UBound(KeyValues, 1) != 0)
						{
							N = Information.UBound(KeyValues, 1);
							for (i = 1; i <= N; i++)
							{
								TheValueList.Add(KeyValues[i].DictCalnevioCode.Trim() + "\t" + KeyValues[i].DictFullText);
							}
						}
						else
						{
							TheValueList.Add(string.Empty);
							TheValueList.Add(" " + VariableDescription);
							TheValueList.Add(string.Empty);
							TheValueList.Add(" " + ListVariable);
							TheValueList.Add(string.Empty);
							if (MaxTextLength != 0)
							{
								TheValueList.Add(" " + Resources.Maximum + ":  " + MaxTextLength.ToString() + " " + Resources.Characters);
							}
							// Like the serotype fallbacks above, this fallback clears EntryIsList.
							EntryIsList = false;
						}

						break;
					}
				}
			}

			// The grid is touched only when one was passed. For free text its Tag is cleared so a
			// list from an earlier call is not kept, and for a list its DataSource must be a
			// DataTable, or the cast throws into the handler.
			if (DataGrid is not null)
			{
				if (EntryIsList)
				{
					DataGrid.Tag = TheValueList;
					PopulateDataTableWithCodeList((DataTable) DataGrid.DataSource, TheValueList);
				}
				else
				{
					DataGrid.Tag = null;
				}
			}

			if (ListControl is not null)
			{
				// The list box gets the built list both for pick lists and for help text, and its
				// Tag holds the same list object.
				ListControl.Tag = TheValueList;
				ListControl.DataSource = TheValueList;
			}

			// True means the entries are codes to choose from; false means the list only describes
			// free-text entry.
			return EntryIsList;
		} catch (Exception ex) {
			// The cancel flag returned by the handler is not read; after the handler returns, the
			// method returns false.
			bool tempUserCancelled = false;
			modMiscellaneous.SystemErrorHandler(ex, "UpdateValueList", ModuleName, false, ref tempUserCancelled, false);
		} return false;
	}
	}
}
