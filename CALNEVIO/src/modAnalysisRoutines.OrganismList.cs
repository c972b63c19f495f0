/*
 * Builds and expands the organism selection used by analyses, and turns typed drug results into
 * numbers. AddOrganismToAnalysisList resolves one entered code in three places: the organism-type
 * list, a fixed set of group codes, or the full organism table. It appends the filled-in record to
 * the caller's array and hands the resolved code and translated name back through its ref
 * parameters. ExpandOrganisms walks such an array and replaces each type, group or genus code with
 * the individual codes FindSpecies returns. GetDrugResultValue rewrites one result string in place
 * and returns a negative interpretation code, a positive zone or MIC value, or 0.
 */
#nullable disable
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Appends one resolved record as the new last element of TheOrganisms; a null or empty
        /// code adds nothing. IfUserMessage false suppresses the confirmation box, so an unknown
        /// code is then added without asking.
        /// </summary>
        public static void AddOrganismToAnalysisList(
            ref TorroTec.Organism[] TheOrganisms,
            ref string TheOrganismCode,
            ref string TheOrganismName,
            ref bool IfUserMessage)
        {
            // Works on a local record, so the early returns below leave TheOrganisms untouched.
            TorroTec.Organism organism = new TorroTec.Organism();
            organism.Initialize();
            string orgTempUpper = string.Empty;
            if (string.IsNullOrEmpty(TheOrganismCode))
                return;
            organism.Code = TheOrganismCode;
            organism.Name = TheOrganismName;
            // Derives the key for both lookups below. The listed lowercase codes keep their case,
            // and 'ebc' is uppercased in the record as well. Anything else has only its key
            // uppercased: 'Abc' gives the key 'ABC' while organism.Code stays 'Abc' until a case
            // below rewrites it.
            switch (organism.Code ?? "")
            {
                case "ana":
                case "gm+":
                case "gm-":
                case "par":
                case "gra":
                case "grb":
                case "grc":
                case "grd":
                case "eco":
                case "bcx":
                    orgTempUpper = organism.Code;
                    break;
                case "scn":
                case "myc":
                case "fun":
                case "nfr":
                case "bs-":
                case "svi":
                    orgTempUpper = organism.Code;
                    break;
                case "ebc":
                    organism.Code = organism.Code.NullSafeUpperInvariant();
                    orgTempUpper = organism.Code;
                    break;
                default:
                    orgTempUpper = organism.Code.NullSafeUpperInvariant();
                    break;
            }
            bool flag = false;
            // A key found in the organism-type list wins over every fixed case below. The
            // comparison is exact and case-sensitive, so 'scn' matches only an entry stored as
            // 'scn'.
            if (((IEnumerable<TorroTec.Organism>)Globals.s_organismTypes).Any<TorroTec.Organism>((Func<TorroTec.Organism, bool>)(o => (o.Code ?? "") == (orgTempUpper ?? ""))))
            {
                // First returns the earliest entry with the code, so with duplicate codes the
                // earlier entry supplies the code, name and type.
                TorroTec.Organism organizm = ((IEnumerable<TorroTec.Organism>)Globals.s_organismTypes).First<TorroTec.Organism>((Func<TorroTec.Organism, bool>)(o => (o.Code ?? "") == (orgTempUpper ?? "")));
                organism.Code = organizm.Code;
                organism.Name = organizm.Name;
                // TypeValue becomes the entry's position in a fresh copy of the list, found with
                // IndexOf.
                organism.TypeValue = ((IEnumerable<TorroTec.Organism>)Globals.s_organismTypes).ToList<TorroTec.Organism>().IndexOf(organizm);
                organism.TypeString = organizm.TypeString;
                flag = true;
            }
            if (!flag)
            {
                // Reached only when the key is not a listed type. Each fixed case uppercases the
                // stored code, sets a resource or translated name, and assigns its group's
                // TypeValue, or -1 for 'ALL' and 'CMS'. Lowercase keys such as 'gra' or 'scn'
                // cannot match these uppercase cases, so they fall to the default.
                switch (orgTempUpper ?? "")
                {
                    case "ALL":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.AllOrganisms;
                        organism.TypeValue = -1;
                        break;
                    case "EBC":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.Enterobacterales;
                        organism.TypeValue = TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue;
                        break;
                    case "NFR":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.NonfermentingGramNegativeRods;
                        organism.TypeValue = TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue;
                        break;
                    case "BS-":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.StreptococcusBetaHemolytic;
                        organism.TypeValue = TorroTec.OrganismGroups.GramPositiveOrganisms.TypeValue;
                        break;
                    case "SVI":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.StreptococcusViridans;
                        organism.TypeValue = TorroTec.OrganismGroups.GramPositiveOrganisms.TypeValue;
                        break;
                    case "SCN":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.StaphylococcusCoagulaseNegative;
                        organism.TypeValue = TorroTec.OrganismGroups.GramPositiveOrganisms.TypeValue;
                        break;
                    case "COF":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.CoryneformBacteria;
                        organism.TypeValue = TorroTec.OrganismGroups.GramPositiveOrganisms.TypeValue;
                        break;
                    case "GRA":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.SalmonellaSpGroupA;
                        organism.TypeValue = TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue;
                        break;
                    case "GRB":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.SalmonellaSpGroupB;
                        organism.TypeValue = TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue;
                        break;
                    case "GRC":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.SalmonellaSpGroupC;
                        organism.TypeValue = TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue;
                        break;
                    case "GRD":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.SalmonellaSpGroupD;
                        organism.TypeValue = TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue;
                        break;
                    case "MAX":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = DynamicTranslator.Organism("Mycobacterium avium complex");
                        organism.TypeValue = TorroTec.OrganismGroups.Mycobacteria.TypeValue;
                        break;
                    case "MTX":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = DynamicTranslator.Organism("Mycobacterium tuberculosis complex");
                        organism.TypeValue = TorroTec.OrganismGroups.Mycobacteria.TypeValue;
                        break;
                    case "SGM":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = DynamicTranslator.Organism("Other slow-growing Mycobacteria");
                        organism.TypeValue = TorroTec.OrganismGroups.Mycobacteria.TypeValue;
                        break;
                    case "RGM":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = DynamicTranslator.Organism("Other rapidly-growing Mycobacteria");
                        organism.TypeValue = TorroTec.OrganismGroups.Mycobacteria.TypeValue;
                        break;
                    case "ECO":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.AllEscherichiaColi;
                        organism.TypeValue = TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue;
                        break;
                    case "XXX":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.NoGrowthAndNegativeResults;
                        organism.TypeValue = TorroTec.OrganismGroups.OtherOrganisms.TypeValue;
                        break;
                    case "BCX":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = DynamicTranslator.Organism("Burkholderia cepacia complex");
                        organism.TypeValue = TorroTec.OrganismGroups.GramNegativeOrganisms.TypeValue;
                        break;
                    case "CMS":
                        organism.Code = organism.Code.NullSafeUpperInvariant();
                        organism.Name = Resources.CommonCommensals;
                        organism.TypeValue = -1;
                        break;
                    default:
                        // Any other key is looked up in the full organism table. The record is
                        // passed by reference, and the bool result decides between typing the
                        // organism and asking the user.
                        bool matched = CodeLookup.MatchOrganism(ref organism, Globals.s_allOrganismsTable);
                        organism.Name = DynamicTranslator.Organism(organism.Name);
                        if (matched)
                        {
                            // Copies the type fields into locals because GetOrganismType takes ref
                            // arguments, then stores its results back into the record.
                            int typeValue = organism.TypeValue;
                            string typeString = organism.TypeString;
                            CodeLookup.GetOrganismType(ref typeValue, ref typeString);
                            organism.TypeValue = typeValue;
                            organism.TypeString = typeString;
                            // A code equal to its genus code keeps its case. Any other matched
                            // code is lowercased and written back to the caller, and
                            // ExpandOrganisms later adds such lowercase codes without expanding
                            // them.
                            if ((organism.Code ?? "") == (organism.GenusCode ?? ""))
                                organism.Name = DynamicTranslator.Organism(organism.Name);
                            else
                            {
                                organism.Code = organism.Code.NullSafeLowerInvariant();
                                TheOrganismCode = organism.Code;
                            }
                        }
                        else if (IfUserMessage && Interaction.MsgBox(organism.Code + " -- " + Resources.ThisCodeIsNotInTheCALNEVIOOrganismList + "\r\n" + Resources.IsTheCodeCorrect, MsgBoxStyle.YesNo | MsgBoxStyle.Critical | MsgBoxStyle.Question | MsgBoxStyle.DefaultButton2, null) == MsgBoxResult.No)
                        {
                            // Answering No clears the caller's code and returns before anything is
                            // appended. Yes, or a suppressed box, lets the unknown code through.
                            TheOrganismCode = string.Empty;
                            return;
                        }
                        break;
                }
            }
            // On every path that reaches the append, the caller's code ends as the record's final
            // code, which may differ in case from what was entered.
            TheOrganismCode = organism.Code;
            // UBound + 2 is the new length: 3 elements (UBound 2) become 4, with the new record at
            // index 3, and an empty array (UBound -1) becomes length 1.
            Array.Resize<TorroTec.Organism>(ref TheOrganisms, Information.UBound((Array)TheOrganisms, 1) + 1 + 1);
            ref TorroTec.Organism organism1 = ref TheOrganisms[Information.UBound((Array)TheOrganisms, 1)];
            organism1.Initialize();
            organism1.Code = organism.Code;
            organism1.Name = DynamicTranslator.Organism(organism.Name);
            TheOrganismName = organism1.Name;
            organism1.GenusCode = organism.GenusCode;
            organism1.TypeValue = organism.TypeValue;
            organism1.TypeString = organism.TypeString;
            organism1.SetGroups(organism.Groups);
        }

        /// <summary>
        /// Returns the expanded organism codes with blanks removed and duplicates collapsed. The
        /// helpers write the ref results of FindSpecies back into the elements, so the caller's
        /// array may have changed Code or TypeString values afterwards.
        /// </summary>
        public static List<string> ExpandOrganisms(TorroTec.Organism[] organisms)
        {
            List<string> stringList = new List<string>();
            // The index is shared with the local helpers, which read whichever element x points at
            // when they run; the walk starts at 1.
            int x = 1;

            // Each helper calls FindSpecies at one level: ORGTYPE is keyed on the element's
            // TypeString, the others on its Code. It stores the possibly changed key back into the
            // element and returns a tab-separated string.
            string localFindSpeciesOrgType()
            {
                string typeString = organisms[x].TypeString;
                string level = "ORGTYPE";
                string species = CodeLookup.FindSpecies(ref typeString, ref level, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                organisms[x].TypeString = typeString;
                return species;
            }

            string localFindSpeciesGroup()
            {
                string code = organisms[x].Code;
                string level = "GROUP";
                string species = CodeLookup.FindSpecies(ref code, ref level, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                organisms[x].Code = code;
                return species;
            }

            string localFindSpeciesSubGroup()
            {
                string code = organisms[x].Code;
                string level = "SUB_GROUP";
                string species = CodeLookup.FindSpecies(ref code, ref level, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                organisms[x].Code = code;
                return species;
            }

            string localFindSpeciesSpecies()
            {
                string code = organisms[x].Code;
                string level = "SPECIES";
                string species = CodeLookup.FindSpecies(ref code, ref level, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                organisms[x].Code = code;
                return species;
            }

            string localFindSpeciesCommonCommensal()
            {
                string code = organisms[x].Code;
                string level = "COMMON_COMMENSAL";
                string species = CodeLookup.FindSpecies(ref code, ref level, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                organisms[x].Code = code;
                return species;
            }

            string localFindSpeciesGenus()
            {
                string code = organisms[x].Code;
                string level = "GENUS";
                string species = CodeLookup.FindSpecies(ref code, ref level, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                organisms[x].Code = code;
                return species;
            }

            int lastIndex = organisms.Count<TorroTec.Organism>() - 1;
            while (x <= lastIndex)
            {
                string organismCode = organisms[x].Code ?? "";
                // 'ALL' ignores the element and expands an empty code at the ALL level.
                if (organismCode == "ALL")
                {
                    string allCode = "";
                    string allUseCode = "ALL";
                    stringList.AddRange(CodeLookup.FindSpecies(ref allCode, ref allUseCode, Globals.s_currentOrganismsTable, Globals.s_narmsLab).Split(Conversions.ToChar("\t")));
                }
                else if (organismCode == (TorroTec.OrganismGroups.GramPositiveOrganisms.Code ?? "") || organismCode == (TorroTec.OrganismGroups.GramNegativeOrganisms.Code ?? "") || organismCode == (TorroTec.OrganismGroups.Anaerobes.Code ?? "") || organismCode == (TorroTec.OrganismGroups.Mycobacteria.Code ?? "") || organismCode == (TorroTec.OrganismGroups.Fungi.Code ?? "") || organismCode == (TorroTec.OrganismGroups.Parasites.Code ?? "") || organismCode == (TorroTec.OrganismGroups.OtherBacteria.Code ?? "") || organismCode == (TorroTec.OrganismGroups.OtherOrganisms.Code ?? ""))
                {
                    // A code equal to one of the organism-group codes is expanded by the element's
                    // TypeString, not by its code.
                    stringList.AddRange(localFindSpeciesOrgType().Split(Conversions.ToChar("\t")));
                }
                else
                {
                    // Each fixed code selects one lookup level. The match is case-sensitive, so a
                    // lowercase 'ebc' falls to the default branch.
                    switch (organismCode)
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
                        case "XXX":
                            stringList.AddRange(localFindSpeciesGroup().Split(Conversions.ToChar("\t")));
                            break;
                        case "ECO":
                        case "GRA":
                        case "GRB":
                        case "GRC":
                        case "GRD":
                            stringList.AddRange(localFindSpeciesSubGroup().Split(Conversions.ToChar("\t")));
                            break;
                        case "BSB":
                        case "BSA":
                        case "NME":
                        case "HIN":
                        case "CDF":
                            stringList.AddRange(localFindSpeciesSpecies().Split(Conversions.ToChar("\t")));
                            break;
                        case "CMS":
                            stringList.AddRange(localFindSpeciesCommonCommensal().Split(Conversions.ToChar("\t")));
                            break;
                        default:
                            // A code containing any uppercase letter differs from its lowercase
                            // form and is expanded at GENUS level. An all-lowercase code such as
                            // 'abc', or one with no letters, is added as it stands.
                            if ((organisms[x].Code.NullSafeLowerInvariant() ?? "") != (organisms[x].Code ?? ""))
                                stringList.AddRange(localFindSpeciesGenus().Split(Conversions.ToChar("\t")));
                            else
                                stringList.Add(organisms[x].Code);
                            break;
                    }
                }
                x++;
            }
            // Results from different elements can overlap, and splitting can yield empty pieces,
            // so whitespace-only entries and repeats are dropped.
            stringList = stringList.Where<string>(orgCode => !string.IsNullOrWhiteSpace(orgCode)).Distinct<string>().ToList<string>();
            return stringList;
        }

        /// <summary>
        /// Interpretation strings give codes from -1 to -11, an accepted zone or MIC reading gives
        /// a positive value, and anything else gives 0 with the string emptied. The setting
        /// Globals.s_mic holds for TestMethod picks the numeric path.
        /// </summary>
        public static float GetDrugResultValue(ref string DrugResultString, Drug.TestCodes TestMethod)
        {
            // A null string throws at Trim. Example: ' ≤0,5 ' becomes '≤0.5' here and '<=0.5'
            // after the replacements below.
            DrugResultString = DrugResultString.Trim().NullSafeUpperInvariant().Replace(",", ".");
            DrugResultString = DrugResultString.Replace("=>", ">=").Replace("=<", "<=");
            DrugResultString = DrugResultString.Replace("≤", "<=").Replace("≥", ">=");
            // For an empty string FirstOrDefault yields '\0'. It matches no case and is not a
            // numeric start, so the result is 0 and an empty string.
            char c = DrugResultString.FirstOrDefault<char>();
            switch (c)
            {
                // Only the exact strings 'NS' and 'NS?' are accepted. Other text starting with N
                // breaks out, fails the numeric-start test and is emptied.
                case 'N':
                    if (DrugResultString == "NS")
                    {
                        DrugResultString = "NS";
                        return -5f;
                    }
                    if (!(DrugResultString == "NS?"))
                        break;
                    DrugResultString = "NS?";
                    return -11f;
                // Any string starting with '?' collapses to '?'.
                case '?':
                    DrugResultString = "?";
                    return -4f;
                // The exact 'R?' keeps its text and returns -6. Anything else starting with R,
                // such as 'RES', becomes 'R' and returns -3.
                case 'R':
                    if (DrugResultString == "R?")
                        return -6f;
                    DrugResultString = "R";
                    return -3f;
                // 'I' and 'I?' must match exactly; other text such as 'INT' is emptied like the N
                // case.
                case 'I':
                    if (DrugResultString == "I")
                    {
                        DrugResultString = "I";
                        return -2f;
                    }
                    if (!(DrugResultString == "I?"))
                        break;
                    DrugResultString = "I?";
                    return -8f;
                // 'S?', 'SDD' and 'SDD?' are checked exactly. Every other S-string, e.g. 'SUS',
                // becomes plain 'S' and returns -1.
                case 'S':
                    if (DrugResultString == "S?")
                    {
                        DrugResultString = "S?";
                        return -7f;
                    }
                    if (DrugResultString == "SDD")
                    {
                        DrugResultString = "SDD";
                        return -9f;
                    }
                    if (DrugResultString == "SDD?")
                    {
                        DrugResultString = "SDD?";
                        return -10f;
                    }
                    DrugResultString = "S";
                    return -1f;
            }
            // Letters that did not return above fail this test and reach the clearing at the
            // bottom.
            bool isNumericStart = (c >= '0' && c <= '9') || c == '.' || c == '<' || c == '=' || c == '>';
            if (isNumericStart)
            {
                // A setting of 0 takes the zone path and 1 the prefixed-value path. Any other
                // value leaves the string to be emptied.
                int mic = Globals.s_mic[(int)TestMethod];
                if (mic == 0)
                {
                    float zoneValue = 0.0f;
                    // For a zone, the value is parsed only through TryParseZoneDiameter. Anything it rejects ends as
                    // an unusable result.
                    if (modAnalysisRoutines.TryParseZoneDiameter(ref DrugResultString, ref zoneValue))
                    {
                        // A parsed zone of 0 is treated as 6, so '0' returns 6 and the text
                        // becomes 6.
                        if (zoneValue == 0.0)
                            zoneValue = 6f;
                        // Only values from 6 to 80 inclusive are accepted. A zone of 85, or text
                        // the parser rejects, falls through and is emptied with result 0.
                        if (zoneValue >= 6.0 && zoneValue <= 80.0)
                        {
                            DrugResultString = zoneValue.ToInvariant();
                            return zoneValue;
                        }
                    }
                }
                else if (mic == 1)
                {
                    float resultValue;
                    string valueText;
                    // Mid is 1-based, so this is the second character: '=' for '<=0.5'.
                    string secondCharacter = Strings.Mid(DrugResultString, 2, 1);
                    switch (c)
                    {
                        // '<=x' keeps x as both result and text. '<x' halves x for both, so '<0.5'
                        // returns 0.25 and becomes '<=.25', because '#.###' drops the leading zero
                        // and keeps at most three decimals.
                        case '<':
                            float atMostValue;
                            if ((secondCharacter ?? "") == "=")
                            {
                                valueText = Strings.Mid(DrugResultString, 3);
                                atMostValue = (float)Conversion.Val(valueText);
                                resultValue = (float)Conversion.Val(valueText);
                            }
                            else
                            {
                                valueText = Strings.Mid(DrugResultString, 2);
                                resultValue = (float)(Conversion.Val(valueText) / 2.0);
                                atMostValue = (float)(Conversion.Val(valueText) / 2.0);
                            }
                            DrugResultString = string.Format(CultureInfo.InvariantCulture, "<={0:#.###}", atMostValue);
                            break;
                        case '>':
                            float aboveValue;
                            // '>=x' returns x but writes half of x into the text, so '>=8' returns
                            // 8 and becomes '>4'. '>x' returns double x and keeps x, so '>8'
                            // returns 16 and stays '>8'.
                            if ((secondCharacter ?? "") == "=")
                            {
                                valueText = Strings.Mid(DrugResultString, 3);
                                resultValue = (float)Conversion.Val(valueText);
                                aboveValue = (float)(Conversion.Val(valueText) / 2.0);
                            }
                            else
                            {
                                valueText = Strings.Mid(DrugResultString, 2);
                                resultValue = (float)(Conversion.Val(valueText) * 2.0);
                                // Doubling 0.12 gives 0.24, which is raised to 0.25; no other
                                // doubled value is adjusted.
                                if (resultValue == 0.24f)
                                    resultValue = 0.25f;
                                aboveValue = (float)Conversion.Val(valueText);
                            }
                            DrugResultString = string.Format(CultureInfo.InvariantCulture, ">{0:#.###}", aboveValue);
                            break;
                        // '=2' and a bare '2' both return 2 and leave the text without a prefix.
                        case '=':
                            valueText = Strings.Mid(DrugResultString, 2);
                            resultValue = (float)Conversion.Val(valueText);
                            DrugResultString = resultValue.ToInvariant();
                            break;
                        default:
                            valueText = DrugResultString;
                            resultValue = (float)Conversion.Val(valueText);
                            DrugResultString = resultValue.ToInvariant();
                            break;
                    }
                    // Conversion.Val reads only the leading numeric part and gives 0 when there is
                    // none. So '<=ABC', '=0' or a lone '>' fail and are emptied, while '4MG'
                    // passes as 4.
                    if (Conversion.Val(valueText) > 0.0)
                        return resultValue;
                }
            }
            // Every rejected input ends here with an empty string and 0, a value no accepted
            // result returns.
            DrugResultString = string.Empty;
            return 0.0f;
        }
    }
}
