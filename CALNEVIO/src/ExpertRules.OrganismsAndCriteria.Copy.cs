/*
 * Decides whether an expert rule's organism list covers a given organism, and writes a rule's drug
 * criteria out as macro lines. CheckExpertRuleOrganism walks the rule's organism entries and
 * returns true on the first entry that matches. An entry can be "ALL", an organism-type group, a
 * fixed organism-group code, a genus, or an exact organism code.
 * SaveMacroExpertRuleDrugCriteriaAbridged splits each criteria record's tab-separated text into
 * pairs of interpretation code and value. It turns each pair into a verb plus an interpretation
 * and writes one "Antibiotics: " line per record. Both methods start at index 1 and never read
 * element 0 of their arrays.
 */
using System;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class ExpertRules
        {
            // ********************************************************************************************
            // **     Check if the expert rule applies to the specified organism
            // ********************************************************************************************
            public static bool CheckExpertRuleOrganism(ExpertRule TheExpertRule, Organism TheOrganism)
            {
                string strTemp;
                // Starts at 1, so entry 0 is never checked; with zero or one entries the loop does
                // not run and the method returns false.
                for (int i = 1; i <= TheExpertRule.Organisms.Length - 1; i++)
                {
                    // Only codes that already equal their uppercase form and are not numeric take
                    // the alphabetic path. Lowercase, mixed-case or numeric codes go to the else
                    // branch, which needs an exact match with the organism's own code. For
                    // example, "ALL" matches everything, but "all" matches only an organism whose
                    // code is literally "all".
                    if ((TheExpertRule.Organisms[i].Code ?? "") == (TheExpertRule.Organisms[i].Code.NullSafeUpperInvariant() ?? "") &&
                        !Information.IsNumeric(TheExpertRule.Organisms[i].Code))
                    {
                        // *** Alphabetic 
                        strTemp = TheExpertRule.Organisms[i].Code ?? "";
                        switch (strTemp)
                        {
                            // The wildcard ends the search at once, whatever entries follow.
                            case "ALL":                                                                 // *** all organisms
                                return true;
                            default:
                                {
                                    // Each type-group code is matched by comparing TypeValue, not
                                    // by name. If the code names a group but the organism's type
                                    // differs, this else-if chain ends without a genus check, and
                                    // the loop moves to the next entry.
                                    if (strTemp == OrganismGroups.GramPositiveOrganisms.Code)               // *** gram positive
                                    {
                                        if (TheOrganism.TypeValue == OrganismGroups.GramPositiveOrganisms.TypeValue)
                                        {
                                            return true;
                                        }
                                    }
                                    else if (strTemp == OrganismGroups.GramNegativeOrganisms.Code)          // *** gram negative
                                    {
                                        if (TheOrganism.TypeValue == OrganismGroups.GramNegativeOrganisms.TypeValue)
                                        {
                                            return true;
                                        }
                                    }
                                    else if (strTemp == OrganismGroups.Anaerobes.Code)                      // *** anaerobes
                                    {
                                        if (TheOrganism.TypeValue == OrganismGroups.Anaerobes.TypeValue)
                                        {
                                            return true;
                                        }
                                    }
                                    else if (strTemp == OrganismGroups.Mycobacteria.Code)                   // *** mycobacteria
                                    {
                                        if (TheOrganism.TypeValue == OrganismGroups.Mycobacteria.TypeValue)
                                        {
                                            return true;
                                        }
                                    }
                                    else if (strTemp == OrganismGroups.Fungi.Code)                          // *** fungi
                                    {
                                        if (TheOrganism.TypeValue == OrganismGroups.Fungi.TypeValue)
                                        {
                                            return true;
                                        }
                                    }
                                    else if (strTemp == OrganismGroups.Parasites.Code)                      // *** parasites
                                    {
                                        if (TheOrganism.TypeValue == OrganismGroups.Parasites.TypeValue)
                                        {
                                            return true;
                                        }
                                    }
                                    else if (strTemp == OrganismGroups.OtherBacteria.Code)                  // *** other bacteria
                                    {
                                        if (TheOrganism.TypeValue == OrganismGroups.OtherBacteria.TypeValue)
                                        {
                                            return true;
                                        }
                                    }
                                    else if (strTemp == OrganismGroups.OtherOrganisms.Code)                 // *** "other organisms"
                                    {
                                        if (TheOrganism.TypeValue == OrganismGroups.OtherOrganisms.TypeValue)
                                        {
                                            return true;
                                        }
                                    }
                                    else
                                    {
                                        // Codes that are not type groups are either one of these
                                        // fixed organism-group codes, checked against the
                                        // organism's Groups membership, or are treated as a genus
                                        // code.
                                        switch (strTemp)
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
                                            case "RGM":                                                         // *** organism groups
                                                if (TheOrganism.Groups.Contains(TheExpertRule.Organisms[i].Code)) { return true; }
                                                break;
                                            default:                                                            // *** genus
                                                // A null GenusCode is compared as an empty string.
                                                if ((TheOrganism.GenusCode ?? "") == strTemp) { return true; }
                                                break;
                                        }
                                    }
                                    // Leaves only the switch; the for loop goes on to the next
                                    // rule entry.
                                    break;
                                }
                        }
                    }
                    // *** Bug#5257 : when loading ABX rules from database, rule.organisms.[].code is not upper case
                    else if ((TheExpertRule.Organisms[i].Code ?? "") == (TheOrganism.Code ?? "")) { return true; }
                }
                // Reached when no entry matched, including when the rule lists no organisms past
                // index 0.
                return false;
            } // *** CheckExpertRuleOrganism() ***

            // ********************************************************************************************
            // **     Expert Rule Drug/Criteria from abridged macro format record (**Format F 13/8/12)
            // ********************************************************************************************
            public static void SaveMacroExpertRuleDrugCriteriaAbridged(System.IO.StreamWriter outputStream, Criteria[] TheDrugCriteriaAbridged)
            {
                // Filled by ParseDelimitedLine through its ref argument and reused for every
                // record.
                string[] strRuleDrug = Array.Empty<string>();
                // strVerb and strInterpretation live outside both loops and are never reset. An
                // interpretation code outside 0–11 therefore repeats the previous pair's text, or
                // adds nothing if it is the first pair written.
                string strVerb = string.Empty;
                string strInterpretation = string.Empty;

                // Records are read from index 1 up to the upper bound, so element 0 is skipped; an
                // array with only element 0 writes nothing.
                int UB = Information.UBound(TheDrugCriteriaAbridged, 1);

                for (int i = 1; i <= UB; i++)
                {
                    ref var dc = ref TheDrugCriteriaAbridged[i];
                    int nFields = 0;
                    // Splits the record's TextValues on tabs into strRuleDrug; nFields is also
                    // returned by reference but is not used afterwards.
                    Misc.ParseDelimitedLine(dc.TextValues, "\t", false, ref nFields, ref strRuleDrug, 0, true);
                    // The pair count uses integer division. Pair c reads fields 2c and 2c+1, and
                    // fields 0 and 1 are never read here. For example, an upper bound of 6 gives
                    // (6-2)/2 = 2 pairs, reading fields 2–3 and 4–5.
                    int nDrugsCriteria = (Information.UBound(strRuleDrug, 1) - 2) / 2;
                    string strCriterion = System.String.Empty;
                    for (int c = 1; c <= nDrugsCriteria; c++)
                    {
                        // Val reads the leading numeric part of the field, and the result is
                        // rounded to a whole interpretation code.
                        int nInterpretation = (int)Math.Round(Conversion.Val(strRuleDrug[c * 2]));
                        float nValue = (float)Conversion.Val(strRuleDrug[c * 2 + 1]);
                        // Codes 0–4, 10 and 11 always emit "=" with a fixed label. Codes 5–9 emit
                        // a comparison operator followed by the numeric value.
                        switch (nInterpretation)
                        {
                            case 0:     //rec.EQR
                                strVerb = "=";
                                strInterpretation = "R";
                                break;
                            case 1:     //rec.EQI
                                strVerb = "=";
                                strInterpretation = "I";
                                break;
                            case 2:     //rec.EQS
                                strVerb = "=";
                                strInterpretation = "S";
                                break;
                            case 3:     //rec.EQNS
                                strVerb = "=";
                                strInterpretation = "NS";
                                break;
                            case 4:     //rec.EQNR
                                strVerb = "=";
                                strInterpretation = "NR";
                                break;
                            case 5:     //rec.GT
                                strVerb = ">";
                                // float.ToString follows the current culture, so any comma is
                                // replaced with a point. For example, 0.5 formatted as "0,5" under
                                // a decimal-comma culture is written as "0.5".
                                strInterpretation = nValue.ToString().Replace(",", ".");
                                break;
                            case 6:     //rec.LT
                                strVerb = "<";
                                strInterpretation = nValue.ToString().Replace(",", ".");
                                break;
                            case 7:     //rec.EQ
                                strVerb = "=";
                                strInterpretation = nValue.ToString().Replace(",", ".");
                                break;
                            case 8:     //rec.GET
                                strVerb = ">=";
                                strInterpretation = nValue.ToString().Replace(",", ".");
                                break;
                            case 9:     //rec.LET
                                strVerb = "<=";
                                strInterpretation = nValue.ToString().Replace(",", ".");
                                break;
                            case 10:    //rec.TEST
                                strVerb = "=";
                                strInterpretation = "TESTED";
                                break;
                            case 11:    //rec.DONT_TEST
                                strVerb = "=";
                                strInterpretation = "NOT_TESTED";
                                break;
                        }
                        // The verb and interpretation are joined with no space. For example, code
                        // 8 with value 2 gives ">=2", and code 0 gives "=R".
                        strCriterion = strCriterion + strVerb + strInterpretation;
                        // A comma goes between pairs but not after the last one, so two pairs give
                        // something like "=R,>=2".
                        if (c < nDrugsCriteria)
                        {
                            strCriterion += ",";
                        }
                    }
                    // The criteria text is appended right after DrugCodeComplete with no separator
                    // added. AntibioticNumber is used directly as an index into
                    // Globals.s_labDrugs.
                    outputStream.WriteLine("Antibiotics: " + Globals.s_labDrugs[dc.AntibioticNumber].DrugCodeComplete + strCriterion);
                }
            } // *** SaveMacroExpertRuleDrugCriteriaAbridged ***
        }
    }
}
