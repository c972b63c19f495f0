/*
 * Decides whether an expert rule applies to an organism, and writes a rule's abridged drug
 * criteria out as text lines. CheckExpertRuleOrganism walks the rule's organism codes and returns
 * on the first one that matches. SaveMacroExpertRuleDrugCriteriaAbridged splits each criteria
 * entry's tab-delimited values into code/number pairs and writes one "Antibiotics: " line per
 * entry, looking the drug up in Globals.s_labDrugs. Both loops start at index 1, so element 0 of
 * each array is never read.
 */
using System;
using Microsoft.VisualBasic;
namespace CALNEVIO
{
	internal static partial class modAnalysisRoutines
	{
		internal partial class ExpertRules
		{
			/// <summary>
			/// Returns false when no code matches, including when the Organisms array's upper bound
			/// is below 1.
			/// </summary>
			public static bool CheckExpertRuleOrganism(ExpertRule TheExpertRule, TorroTec.Organism TheOrganism)
			{
				int x = 0;
				{
					Int32 tempLoopVar_x = Information.UBound(TheExpertRule.Organisms, 1);
					x = 1;
					while (x <= tempLoopVar_x)
					{
						// Only an uppercase, non-numeric code is read as a group or genus code. A
						// mixed-case or numeric code, such as "123", goes to the branch further
						// down and is compared with the organism's own Code.
						if (string.Equals(TheExpertRule.Organisms[x].Code ?? "", TorroTec.String_Ext.NullSafeUpperInvariant(TheExpertRule.Organisms[x].Code) ?? "", StringComparison.Ordinal) && !Information.IsNumeric(TheExpertRule.Organisms[x].Code))
						{
							string code = TheExpertRule.Organisms[x].Code ?? "";
							if (string.Equals(code, "ALL", StringComparison.Ordinal))
							{
								return true;
							}
							else if (string.Equals(code, TorroTec.OrganismGroups.GramPositiveOrganisms.Code ?? "", StringComparison.Ordinal))
							{
								// A group code matches by comparing TypeValue, not by comparing
								// codes. If the types differ, no genus check follows and the loop
								// moves to the next code.
								if (TheOrganism.TypeValue == TorroTec.OrganismGroups.GramPositiveOrganisms.TypeValue)
								{
									return true;
								}
							}
							else if (string.Equals(code, TorroTec.OrganismGroups.GramNegativeOrganisms.Code ?? "", StringComparison.Ordinal))
							{
								if (TheOrganism.TypeValue == TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue)
								{
									return true;
								}
							}
							else if (string.Equals(code, TorroTec.OrganismGroups.Anaerobes.Code ?? "", StringComparison.Ordinal))
							{
								if (TheOrganism.TypeValue == TorroTec.OrganismGroups.Anaerobes.TypeValue)
								{
									return true;
								}
							}
							else if (string.Equals(code, TorroTec.OrganismGroups.Mycobacteria.Code ?? "", StringComparison.Ordinal))
							{
								if (TheOrganism.TypeValue == TorroTec.OrganismGroups.Mycobacteria.TypeValue)
								{
									return true;
								}
							}
							else if (string.Equals(code, TorroTec.OrganismGroups.Fungi.Code ?? "", StringComparison.Ordinal))
							{
								if (TheOrganism.TypeValue == TorroTec.OrganismGroups.Fungi.TypeValue)
								{
									return true;
								}
							}
							else if (string.Equals(code, TorroTec.OrganismGroups.Parasites.Code ?? "", StringComparison.Ordinal))
							{
								if (TheOrganism.TypeValue == TorroTec.OrganismGroups.Parasites.TypeValue)
								{
									return true;
								}
							}
							else if (string.Equals(code, TorroTec.OrganismGroups.OtherBacteria.Code ?? "", StringComparison.Ordinal))
							{
								if (TheOrganism.TypeValue == TorroTec.OrganismGroups.OtherBacteria.TypeValue)
								{
									return true;
								}
							}
							else if (string.Equals(code, TorroTec.OrganismGroups.OtherOrganisms.Code ?? "", StringComparison.Ordinal))
							{
								if (TheOrganism.TypeValue == TorroTec.OrganismGroups.OtherOrganisms.TypeValue)
								{
									return true;
								}
							}
							else
							{
								// The listed codes are looked up in the organism's Groups. Any
								// other uppercase code is treated as a genus and compared with
								// GenusCode.
								switch (code)
								{
									case "EBC":
									case "NFR":
									case "BS-":
									case "SVI":
									case "SCN":
									case "BCX":
									case "COF":
									case "MAX":
									case "MTX":
									case "SGM":
									case "RGM":
										if (TheOrganism.Groups.Contains(TheExpertRule.Organisms[x].Code))
										{
											return true;
										}
										break;
									default:
										if (string.Equals(TheOrganism.GenusCode ?? "", code, StringComparison.Ordinal))
										{
											return true;
										}
										break;
								}
							}
						}
						else if (string.Equals(TheExpertRule.Organisms[x].Code ?? "", TheOrganism.Code ?? "", StringComparison.Ordinal))
						{
							return true;
						}
						x += 1;
					}
				}
				return false;
			}
			public static void SaveMacroExpertRuleDrugCriteriaAbridged(System.IO.StreamWriter outputStream, TorroTec.Criteria[] TheDrugCriteriaAbridged)
			{
				int x = 0;
				int y = 0;
				int count = 0;
				string[] values = System.Array.Empty<string>();
				string strVerb = string.Empty;
				string strInterpretation = string.Empty;
				{
					Int32 tempLoopVar_x = Information.UBound(TheDrugCriteriaAbridged, 1);
					x = 1;
					while (x <= tempLoopVar_x)
					{
						var theCriteria = TheDrugCriteriaAbridged[x];
						int fieldCount = 0;
						// Splits TextValues on tab characters into values; the pairs read below
						// start at index 2.
						TorroTec.Misc.ParseDelimitedLine(theCriteria.TextValues, "\t", false, ref fieldCount, ref values, 0, true);
						// Number of code/number pairs. For example, an upper bound of 6 gives
						// (6-2)/2 = 2 pairs, read from indices 2–3 and 4–5.
						count = (Information.UBound(values, 1) - 2) / 2;
						string strCriterion = string.Empty;
						{
							Int32 tempLoopVar_y = count;
							y = 1;
							while (y <= tempLoopVar_y)
							{
								// The even index holds the criterion code and the next index holds
								// its number. Conversion.Val returns 0 for text that isn't
								// numeric, so such a code is written as "R".
								int crit = (int)Math.Round(Conversion.Val(values[y * 2]));
								float n = (float)Conversion.Val(values[y * 2 + 1]);
								// Codes 0–4, 10 and 11 write a fixed interpretation after "=".
								// Codes 5–9 write the number after a comparison verb. Any other
								// code keeps the previous pair's verb and interpretation, or empty
								// strings if it is the first pair.
								switch (crit)
								{
									case 0:
										strVerb = "=";
										strInterpretation = "R";
										break;
									case 1:
										strVerb = "=";
										strInterpretation = "I";
										break;
									case 2:
										strVerb = "=";
										strInterpretation = "S";
										break;
									case 3:
										strVerb = "=";
										strInterpretation = "NS";
										break;
									case 4:
										strVerb = "=";
										strInterpretation = "NR";
										break;
									case 5:
										strVerb = ">";
										// Replacing the comma keeps a period as the decimal mark
										// when the current culture formats numbers with a comma,
										// so 0,5 is written as 0.5.
										strInterpretation = n.ToString().Replace(",", ".");
										break;
									case 6:
										strVerb = "<";
										strInterpretation = n.ToString().Replace(",", ".");
										break;
									case 7:
										strVerb = "=";
										strInterpretation = n.ToString().Replace(",", ".");
										break;
									case 8:
										strVerb = ">=";
										strInterpretation = n.ToString().Replace(",", ".");
										break;
									case 9:
										strVerb = "<=";
										strInterpretation = n.ToString().Replace(",", ".");
										break;
									case 10:
										strVerb = "=";
										strInterpretation = "TESTED";
										break;
									case 11:
										strVerb = "=";
										strInterpretation = "NOT_TESTED";
										break;
								}
								strCriterion = string.Concat(strCriterion, strVerb, strInterpretation);
								// Pairs are separated by commas with none after the last, giving
								// text such as "=R,>=2".
								if (y < count)
								{
									strCriterion += ",";
								}
								y += 1;
							}
						}
						// The criterion text follows the drug code directly, with no separator.
						// When count is 0 or less, the line holds only the drug code.
						outputStream.WriteLine(string.Concat("Antibiotics: ", Globals.s_labDrugs[theCriteria.AntibioticNumber].DrugCodeComplete, strCriterion));
						x += 1;
					}
				}
			}
		}
	}
}
