/*
 * Builds, for one data-entry field, either a list of allowed codes or a block of help text, and
 * shows it in a list box and optionally in a grid. UpdateValueList picks a branch from the field
 * type and then the field name. The sources are fixed codes from resources, library code lists,
 * location tables held in Globals, the laboratory's own codes read through RetrieveUserCodes, or
 * organism and specimen lists kept in module-level caches that are rebuilt when the language or
 * source type changes. Each selectable row is a code, a tab, then display text, while help rows
 * have no tab. The return value tells the caller which kind of list was produced.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modConfigurationRoutines
    {
        /// <summary>
        /// Returns true when the list holds selectable codes, and false when it holds help text or
        /// when an exception was caught. Both display controls may be null and are then skipped.
        /// UseGroupList matters only for the animal species field, SetBreakpoints only for organism
        /// groups, and TheCurrentOrganismForSerotype only for serotypes. TheFieldNumber selects the
        /// entry in TheDataFields whose configured codes RetrieveUserCodes reads.
        /// </summary>
        public static bool UpdateValueList(ref int TheFieldNumber, ref DataField[] TheDataFields, ref string ListVariable, ref string VariableType, ref string VariableDescription, ListBox ListControl, string ListLengthSelection, ref int MaxTextLength, ref string SourceType, ref bool SetBreakpoints, ref string TheCurrentOrganismForSerotype, [Optional] List<string> AdditionalEARSNetCAESAR_Values, [Optional] ref TorroTec.DoubleBufferedDataGridView DataGrid, bool UseGroupList = false)
        {
            // Shared counter for the table loops below, which run from 1 because slot 0 of those
            // arrays holds no entry.
            int i;
            string TheOrganismCode;
            string TheOrganismDesc;
            // Filled by RetrieveUserCodes. Each branch starts it as a one-slot array, so an upper
            // bound still at 0 after the call means no codes were found.
            DictionaryEntry[] UserCodes;
            
            
            string language;

            try
            {
                // Collects every row in display order. At the end this same List instance becomes
                // the Tag and data source of the controls, so rows appear exactly in the order
                // they are added here.
                List<string> list = new List<string>();

                // Starts true and is cleared only by branches that end with help text, telling the
                // caller and the grid step that there is nothing to pick.
                bool ValuesFound = true;

                // Caller-supplied extra rows are added first, so they appear above everything
                // generated below; when the argument is omitted nothing is added.
                if (!(AdditionalEARSNetCAESAR_Values == null))
                {
                    list.AddRange(AdditionalEARSNetCAESAR_Values);
                }

                // A null field type is compared as the empty string, so it falls through to the
                // default branch, where the field name decides the list.
                switch (VariableType ?? "")
                {
                    // Date fields have no code list. The box shows the description and field name,
                    // plus, for date of birth only, the formula by which age follows from the
                    // specimen date.
                    case var dateType when dateType == TorroTec.FieldTypes.Date_:
                        {
                            list.Add("");
                            list.Add(" " + VariableDescription);
                            list.Add("");
                            list.Add(" " + ListVariable);
                            if (ListVariable == CommonFields.Origin.DateOfBirth)
                            {
                                list.Add("");
                                list.Add(" [" + Resources.Age + "] = [" + Resources.SpecimenDate + "] - [" + Resources.DateOfBirth + "]");
                            }
                            ValuesFound = false;
                            break;
                        }

                    default:
                        {
                            // Antibiotic fields are recognised by name before the named-field
                            // switch, so they never reach it. They get help text: the description,
                            // the drug code as shown to the user, and the maximum entry length.
                            if (TorroTec.Misc.IsAntibioticField(ListVariable))
                            {
                                list.Add("");
                                list.Add(" " + VariableDescription);
                                list.Add("");
                                // These locals exist only to fill the ref parameters of the
                                // display lookup; only its returned text is added to the list.
                                string tempDrugCode = "";
                                string value = "";
                                string text = "";
                                list.Add(" " + GetDrugCodeCompleteDisplayFromCalnevioCodeComplete(ref ListVariable, ref tempDrugCode, ref value, ref text));                            
                                list.Add("");
                                list.Add(" " + Resources.Maximum + ":  " + MaxTextLength + " " + Resources.Characters);
                                ValuesFound = false;
                                // This break leaves the outer switch section, so the named-field
                                // switch below is skipped for antibiotic fields.
                                break;
                            }

                            // The field name picks the list. A null name compares as empty and
                            // ends in the default branch, which reads the laboratory's configured
                            // codes.
                            switch (ListVariable ?? "")
                            {
                                // Both names show the same animal type list as the AnimalType
                                // field further down.
                                case "TYPE_ORIG":
                                case "CATEGORY":
                                    {
                                        TorroTec.CodeListLibrary.AddCodesToValueList(AnimalTypes.DefaultList(Globals.s_applicationCodePath), list);
                                        break;
                                    }
                                // Patient identifiers are free text, so only help is shown. The
                                // length line appears only when MaxTextLength is non-zero, and the
                                // rows end with a note about quality control strains.
                                case var patientId when patientId == CommonFields.Origin.PatientID:
                                    {
                                        list.Add(string.Empty);
                                        list.Add(" " + VariableDescription);
                                        list.Add(string.Empty);
                                        list.Add(" " + ListVariable);
                                        list.Add(string.Empty);
                                        if (MaxTextLength != 0)
                                        {
                                            list.Add(" " + Resources.Maximum + ":  " + MaxTextLength + " " + Resources.Characters);
                                            list.Add(string.Empty);
                                        }
                                        list.Add(Resources.YouCanAlsoEnterResultsForQualityControlStrains);
                                        ValuesFound = false;
                                        break;
                                    }

                                // The hidden origin field gets four one-letter codes with
                                // localized names, in the order human, animal, food, environment.
                                case var @case when @case == CommonFields.Hidden.Origin:
                                    {
                                        list.Add("h\t" + TorroTec.TorroTec_Resources.Resources.Human);
                                        list.Add("a\t" + TorroTec.TorroTec_Resources.Resources.Animal);
                                        list.Add("f\t" + Resources.Food);
                                        list.Add("e\t" + Resources.Environment);
                                        break;
                                    }

                                // Age is entered as text. The help lists the accepted forms: a
                                // bare number for years, and suffixes m, d and w for months, days
                                // and weeks. For example, 3m means three months and 2w two weeks.
                                case var case1 when case1 == CommonFields.Origin.Age:
                                    list.Add("");
                                    list.Add("  " + Resources.Age);
                                    list.Add("");
                                    list.Add("  " + Resources.Years + ":   1,2,3,...");
                                    list.Add("  " + Resources.Months + ":  1m,2m,3m,...,11m");
                                    list.Add("  " + Resources.Days + ":    1d,2d,3d,...,30d");
                                    list.Add("  " + Resources.Weeks + ":   1w,2w,3w,...,51w");
                                    list.Add("");
                                    list.Add("  [" + Resources.Age + "] = [" + Resources.SpecimenDate + "] - [" + Resources.DateOfBirth + "]");
                                    ValuesFound = false;
                                    break;

                                // Sex has a fixed four-code list. The blank and heading rows
                                // before it carry no tab, so they display as text rather than
                                // codes.
                                case var case2 when case2 == CommonFields.Origin.Sex:
                                    {
                                        list.Add("");
                                        list.Add("  " + Resources.Sex);
                                        list.Add("");
                                        list.Add("f\t" + Resources.Female);
                                        list.Add("m\t" + Resources.Male);
                                        list.Add("o\t" + Resources.Other);
                                        list.Add("u\t" + Resources.Unknown);
                                        break;
                                    }

                                // Ward rows come from the location table in Globals, indices 1 to
                                // its upper bound. The code is trimmed so that trailing spaces do
                                // not become part of the chosen value.
                                case var case3 when case3 == CommonFields.Location.Ward:
                                    {
                                        int end = Information.UBound(Globals.s_locations, 1);
                                        for (i = 1; i <= end; i++)
                                        {
                                            list.Add(Globals.s_locations[i].LocationCode.Trim() + "\t" + Globals.s_locations[i].LocationName);
                                        }
                                        break;
                                    }

                                // Institutions follow the same 1-based loop; their code is added
                                // as stored, without trimming.
                                case var case4 when case4 == CommonFields.Location.Institution:
                                    {
                                        int end = Information.UBound(Globals.s_institutions, 1);
                                        for (i = 1; i <= end; i++)
                                        {
                                            list.Add(Globals.s_institutions[i].Code + "\t" + Globals.s_institutions[i].Text);
                                        }
                                        break;
                                    }

                                // Departments use the same loop but show their display text rather
                                // than a plain name.
                                case var case5 when case5 == CommonFields.Location.Department:
                                    {
                                        int end = Information.UBound(Globals.s_departments, 1);
                                        for (i = 1; i <= end; i++)
                                        {
                                            list.Add(Globals.s_departments[i].Code + "\t" + Globals.s_departments[i].TextDisplay);
                                        }
                                        break;
                                    }

                                // Ward types depend on the source type, matched exactly against
                                // the upper-case names HUMAN, ANIMAL and FOOD; any other value,
                                // including null, gets the default list.
                                case var case6 when case6 == CommonFields.Location.WardType:
                                    {
                                        switch ((SourceType ?? ""))
                                        {
                                            case "HUMAN":
                                                {
                                                    TorroTec.CodeListLibrary.AddCodesToValueList(LocationTypes.Human(Globals.s_applicationCodePath), list);
                                                    break;
                                                }
                                            case "ANIMAL":
                                                {
                                                    TorroTec.CodeListLibrary.AddCodesToValueList(LocationTypes.Animal(Globals.s_applicationCodePath), list);
                                                    break;
                                                }
                                            case "FOOD":
                                                {
                                                    TorroTec.CodeListLibrary.AddCodesToValueList(LocationTypes.Food(Globals.s_applicationCodePath), list);
                                                    break;
                                                }
                                            default:
                                                {
                                                    TorroTec.CodeListLibrary.AddCodesToValueList(LocationTypes.DefaultList(Globals.s_applicationCodePath), list);
                                                    break;
                                                }
                                        }
                                        break;
                                    }

                                // UseGroupList takes precedence over any length selection.
                                // Otherwise ListLengthSelection is compared with the localized
                                // resource texts for aerial, aquatic and terrestrial, so it must
                                // carry the text in the current interface language. Anything else
                                // gives the default species list.
                                case var case7 when case7 == TorroTec.VetFields.AnimalSpecies:
                                    {
                                        if (UseGroupList)
                                        {
                                            TorroTec.CodeListLibrary.AddCodesToValueList(TorroTec.AnimalSpeciesGroup.DefaultList(Globals.s_applicationCodePath), list);
                                        }
                                        else if ((ListLengthSelection ?? "") == Resources.Aerial)
                                        {
                                            TorroTec.CodeListLibrary.AddCodesToValueList(AnimalSpecies.AerialList(Globals.s_applicationCodePath), list);
                                        }
                                        else if ((ListLengthSelection ?? "") == Resources.Aquatic)
                                        {
                                            TorroTec.CodeListLibrary.AddCodesToValueList(AnimalSpecies.AquaticList(Globals.s_applicationCodePath), list);
                                        }
                                        else if ((ListLengthSelection ?? "") == Resources.Terrestrial)
                                        {
                                            TorroTec.CodeListLibrary.AddCodesToValueList(AnimalSpecies.TerrestrialList(Globals.s_applicationCodePath), list);
                                        }
                                        else
                                        {
                                            TorroTec.CodeListLibrary.AddCodesToValueList(AnimalSpecies.DefaultList(Globals.s_applicationCodePath, true), list);
                                        }

                                        break;
                                    }

                                case var case8 when case8 == TorroTec.VetFields.AnimalType:
                                    {
                                        TorroTec.CodeListLibrary.AddCodesToValueList(AnimalTypes.DefaultList(Globals.s_applicationCodePath), list);
                                        break;
                                    }

                                case "FOOD_CAT":
                        {
                            // A fresh one-slot array on each call, so codes read during an earlier
                            // call cannot leak into this list.
                            UserCodes = new DictionaryEntry[1];
                            // A property cannot be passed by ref in C#, so the configuration file
                            // name is copied to a local, passed to RetrieveUserCodes, and written
                            // back. Any change the call makes to the name is kept.
                            string userCodeFile = Globals.Laboratory.ConfigurationFile;
                            bool userCodeFlag = true;
                            bool extraCodeFlag = false;
                            RetrieveUserCodes(ref TheFieldNumber, ref TheDataFields, ref Globals.s_applicationConfigPath, ref userCodeFile, ref UserCodes, ref userCodeFlag, ref extraCodeFlag);
                            Globals.Laboratory.ConfigurationFile = userCodeFile;
                            int end = Information.UBound(UserCodes, 1);
                            // Rows run from index 1 to the upper bound. With no codes the bound is
                            // 0, the loop adds nothing, and no help text is added in its place.
                            for (i = 1; i <= end; i++)
                            {
                                list.Add(UserCodes[i].DictCalnevioCode.Trim() + "\t" + UserCodes[i].DictFullText);
                            }
                            break;
                        }

                                case var case10 when case10 == TorroTec.VetFields.MarketCategory:
                                    {
                                        TorroTec.CodeListLibrary.AddCodesToValueList(MarketCategories.DefaultList(Globals.s_applicationCodePath), list);
                                        break;
                                    }

                                // Patient types depend on the source type like ward types, but
                                // only HUMAN and ANIMAL have their own lists; FOOD falls into the
                                // default list with any other value.
                                case var case11 when case11 == CommonFields.Origin.PatientType:
                                    {
                                        switch ((SourceType ?? ""))
                                        {
                                            case "HUMAN":
                                                {
                                                    TorroTec.CodeListLibrary.AddCodesToValueList(PatientTypes.Human, list);
                                                    break;
                                                }
                                            case "ANIMAL":
                                                {
                                                    TorroTec.CodeListLibrary.AddCodesToValueList(PatientTypes.Animal, list);
                                                    break;
                                                }
                                            default:
                                                {
                                                    TorroTec.CodeListLibrary.AddCodesToValueList(PatientTypes.DefaultList, list);
                                                    break;
                                                }
                                        }
                                        break;
                                    }

                                case "SEX_CATEG":
                                    {
                                        TorroTec.CodeListLibrary.AddCodesToValueList(SexCategories.DefaultList(Globals.s_applicationCodePath), list);
                                        break;
                                    }

                                // Specimen types come from three cached lists chosen by
                                // ListLengthSelection: GLASS, Short, or anything else for the
                                // standard list. Each cache is rebuilt by FilterSpecimenTypes over
                                // the full specimen table with its own pair of flags, and is
                                // reused until it is empty or stale.
                                case var case12 when case12 == CommonFields.Specimen.SpecimenType:
                                    {
                                        if ((ListLengthSelection??"") == "GLASS")
                                        {
                                            // The GLASS cache is rebuilt when it is empty or when
                                            // the specimen language differs from the language
                                            // recorded at its last build.
                                            if (s_glassSpecTypeList.Count == 0 || s_glassSpecTypeListLanguage != SpecimenTranslator.SpecimenLanguage)
                                            {
                                                // The language is recorded together with the
                                                // rebuild, so the next call compares against the
                                                // language this list was built in.
                                                s_glassSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;
                                                s_glassSpecTypeList = SpecimenTranslator.FilterSpecimenTypes(Globals.s_specimens,SourceType,false,true);
                                            }
                                            list.AddRange(s_glassSpecTypeList);
                                        }
                                        else if ((ListLengthSelection ?? "") == "Short")
                                        {
                                            // The short list is rebuilt when it is empty, when no
                                            // source type has been recorded, or when the source
                                            // type or specimen language changed. For example, a
                                            // HUMAN call after an ANIMAL call forces a rebuild,
                                            // while a second HUMAN call in the same language
                                            // reuses the cache.
                                            if (s_shortSpecTypeList.Count == 0 || 
                                                string.IsNullOrEmpty(s_shortSpecTypeListSourceType) ||
                                                (s_shortSpecTypeListSourceType != SourceType || 
                                                s_shortSpecTypeListLanguage!= SpecimenTranslator.SpecimenLanguage))
                                            {
                                                s_shortSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;
                                                s_shortSpecTypeListSourceType = SourceType;
                                                s_shortSpecTypeList = SpecimenTranslator.FilterSpecimenTypes(Globals.s_specimens, SourceType,true, false);
                                            }
                                            list.AddRange(s_shortSpecTypeList);
                                        }
                                        else
                                        {
                                            // Same rebuild rule as the short list, but kept in
                                            // separate fields, so switching between short and
                                            // standard selections does not throw away either
                                            // cache.
                                            if (s_standardSpecTypeList.Count == 0 ||
                                                string.IsNullOrEmpty(s_standardSpecTypeListSourceType) ||
                                                (s_standardSpecTypeListSourceType != SourceType ||
                                                s_standardSpecTypeListLanguage != SpecimenTranslator.SpecimenLanguage))
                                            {
                                                s_standardSpecTypeListLanguage = SpecimenTranslator.SpecimenLanguage;
                                                s_standardSpecTypeListSourceType = SourceType;
                                                s_standardSpecTypeList = SpecimenTranslator.FilterSpecimenTypes(Globals.s_specimens,SourceType, false, false);
                                            }
                                            list.AddRange(s_standardSpecTypeList);
                                        }
                                        break;
                                    }

                                case var case13 when case13 == CommonFields.Specimen.Reason:
                                    {
                                        TorroTec.CodeListLibrary.AddCodesToValueList(TorroTec.SpecimenReasons.DefaultList(Globals.s_applicationCodePath), list);
                                        break;
                                    }

                                // Organisms offer three lists: extended, GLASS and standard. The
                                // extended list is chosen by "True", "Extended" or "1", so a
                                // boolean turned into text, the name or a numeric flag all select
                                // it.
                                case var case14 when case14 == CommonFields.Microbiology.Organism:
                                    {
                                        string lengthSelection = ListLengthSelection ?? "";
                                        if (lengthSelection == bool.TrueString || lengthSelection == "Extended" || lengthSelection == "1")
                                        {
                                            // The extended list is built from every row of the
                                            // all-organisms table and reused until the organism
                                            // language changes.
                                            if (s_extendedOrganismList.Count == 0 || s_extendedOrganismListLanguage != DynamicTranslator.OrganismsLanguage)
                                            {
                                                // Cleared before refilling, so a language change
                                                // does not leave rows translated into the previous
                                                // language.
                                                s_extendedOrganismList.Clear();
                                                s_extendedOrganismListLanguage = DynamicTranslator.OrganismsLanguage;
                                                language = string.Empty;
                                                foreach (DataRow organismRow in Globals.s_allOrganismsTable.Rows)
                                                {
                                                    TheOrganismCode = DatabaseHelper.NullSafeString(organismRow["ORG"]);
                                                    // When a row names a replacement, that replacement
                                                    // code is listed with this row's description, so
                                                    // picking the entry stores the replacement code.
                                                    var replacedBy = DatabaseHelper.NullSafeString(organismRow["REPLACED_BY"]);
                                                    if (!string.IsNullOrEmpty(replacedBy))
                                                    {
                                                        TheOrganismCode = replacedBy;
                                                    }
                                                    // The description is read from the column named
                                                    // after the organism field and translated at display
                                                    // time.
                                                    TheOrganismDesc = DatabaseHelper.NullSafeString(organismRow[CommonFields.Microbiology.Organism]);
                                                    switch (language??"")
                                                    {
                                                        case var caseSwitchLanguage when caseSwitchLanguage == "Chinese, Simplified":
                                                            s_extendedOrganismList.Add($"{TheOrganismCode.Trim()}{"\t"}{TheOrganismDesc}{"\t"}{DynamicTranslator.Organism(TheOrganismDesc)}");
                                                            break;
                                                        default:
                                                            s_extendedOrganismList.Add($"{TheOrganismCode.Trim()}{"\t"}{DynamicTranslator.Organism(TheOrganismDesc)}");
                                                            break;
                                                    }
                                                }
                                            }
                                            list.AddRange(s_extendedOrganismList);
                                        }
                                        else if (lengthSelection == "GLASS")
                                        {
                                            // The GLASS list is a fixed set of nine codes,
                                            // including one for no growth. Only the names are
                                            // translated, so the list is rebuilt whenever the
                                            // organism language changes.
                                            if (s_glassOrganismList.Count == 0 || s_glassOrganismsListLanguage != DynamicTranslator.OrganismsLanguage)
                                            {
                                                s_glassOrganismList.Clear();
                                                s_glassOrganismsListLanguage = DynamicTranslator.OrganismsLanguage;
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
                                            list.AddRange(s_glassOrganismList);
                                        }
                                        else
                                        {
                                            // The standard list reads the common organisms from
                                            // index 1 to Count minus 1. For an array of 51 slots,
                                            // that gives entries 1 to 50.
                                            if (s_standardOrganismList.Count == 0 || s_standardOrganismListLanguage != DynamicTranslator.OrganismsLanguage)
                                            {
                                                s_standardOrganismList.Clear();
                                                s_standardOrganismListLanguage = DynamicTranslator.OrganismsLanguage;
                                                int slen = Globals.s_commonOrganisms.Count() - 1;
                                                for (i = 1; i <= slen; i++)
                                                {
                                                    // Both the code and the translated name are trimmed
                                                    // before joining them with a tab.
                                                    var temp = Globals.s_commonOrganisms[i].Code.Trim() + "\t" + DynamicTranslator.Organism(Globals.s_commonOrganisms[i].Name).Trim();
                                                    s_standardOrganismList.Add(temp);
                                                }
                                            }

                                            list.AddRange(s_standardOrganismList);
                                        }
                                        break;
                                    }

                                case "ORGANISMGROUPS":
                                    {
                                        // SetBreakpoints selects a separate organism group list
                                        // for breakpoint setup; every other use gets the full
                                        // list.
                                        if (SetBreakpoints)
                                        {
                                            list.AddRange(OrganismGroupsForBreakpoints.ToArray());
                                        }
                                        else
                                        {
                                            list.AddRange(OrganismGroupsFullList.ToArray());
                                        }
                                        break;
                                    }

                                case var case16 when case16 == CommonFields.Hidden.OrganismType:
                                    {
                                        TorroTec.CodeListLibrary.AddCodesToValueList(OrganismTypeCodes.DefaultList, list);
                                        break;
                                    }

                                // Screening test fields share one layout: a blank row, a
                                // translated heading for the test, another blank row, then the two
                                // codes + and - for positive and negative.
                                case var case20 when case20 == CommonFields.Microbiology.BetaLactamase || case20 == CommonFields.Microbiology.ESBL || case20 == CommonFields.Microbiology.MRSA || case20 == CommonFields.Microbiology.MrsaScreeningTest || case20 == CommonFields.Microbiology.InducibleClindamycinResistance || case20 == CommonFields.Microbiology.MecA_PCR || case20 == CommonFields.Microbiology.MecC_PCR || case20 == CommonFields.Microbiology.AmpC || case20 == CommonFields.Microbiology.CarbapenemResistance || case20 == CommonFields.Microbiology.VRE || case20 == "PBP2A_AGGL" || case20 == "OXA_SCREEN" || case20 == "MLS_DTEST" || case20 == "DTEST_ERY":
                                    {
                                        list.Add("");
                                        // The heading is chosen by field name a second time. Most
                                        // cases pass an English name to the translator, while ESBL
                                        // passes the field name itself.
                                        switch (ListVariable ?? "" )
                                        {
                                            case var betaLactamaseField when betaLactamaseField == CommonFields.Microbiology.BetaLactamase:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("Beta-lactamase"));
                                                    break;
                                                }

                                            case var esblField when esblField == CommonFields.Microbiology.ESBL:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField(CommonFields.Microbiology.ESBL));
                                                    break;
                                                }

                                            case var mrsaField when mrsaField == CommonFields.Microbiology.MRSA:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("MRSA"));
                                                    break;
                                                }

                                            case var mrsaScreenField when mrsaScreenField == CommonFields.Microbiology.MrsaScreeningTest:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("MRSA screening test"));
                                                    break;
                                                }

                                            case var vreField when vreField == CommonFields.Microbiology.VRE:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("VRE"));
                                                    break;
                                                }

                                            case "OXA_SCREEN":
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("Oxacillin screen test"));
                                                    break;
                                                }

                                            // Three field names share the inducible clindamycin
                                            // resistance heading.
                                            case var clindamycinField when clindamycinField == CommonFields.Microbiology.InducibleClindamycinResistance:
                                            case "MLS_DTEST":
                                            case "DTEST_ERY":
                                            {
                                                    list.Add("  " + DynamicTranslator.DataField("Inducible clindamycin resistance"));
                                                    break;
                                                }

                                            case var mecAField when mecAField == CommonFields.Microbiology.MecA_PCR:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("PCR for mecA"));
                                                    break;
                                                }

                                            case var mecCField when mecCField == CommonFields.Microbiology.MecC_PCR:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("PCR for mecC"));
                                                    break;
                                                }

                                            case "PBP2A_AGGL":
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("PBP2a latex agglutination"));
                                                    break;
                                                }

                                            case var carbapenemField when carbapenemField == CommonFields.Microbiology.CarbapenemResistance:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("Carbapenem resistance"));
                                                    break;
                                                }

                                            case var ampCField when ampCField == CommonFields.Microbiology.AmpC:
                                                {
                                                    list.Add("  " + DynamicTranslator.DataField("AmpC production"));
                                                    break;
                                                }
                                        }

                                        list.Add("");
                                        list.Add("+" + "\t" + Resources.Positive);
                                        list.Add("-" + "\t" + Resources.Negative);
                                        break;
                                    }

                                // Hospital codes are the laboratory code plus one letter. For
                                // laboratory code XYZ, the rows are XYZA to XYZJ with empty text,
                                // then three rows holding a dot, then XYZX labelled unknown.
                                case "EARSS_HOSP":
                                    {
                                        foreach (char hospitalSuffix in "ABCDEFGHIJ")
                                        {
                                            list.Add(Globals.Laboratory.LaboratoryCode + hospitalSuffix + "\t");
                                        }
                                        list.Add(".\t");
                                        list.Add(".\t");
                                        list.Add(".\t");
                                        list.Add(Globals.Laboratory.LaboratoryCode + "X\t" + Resources.Unknown);
                                        break;
                                    }

                                // Serotype codes come from the laboratory configuration. If the
                                // field's list type is TABLE, every code is listed with its text;
                                // otherwise the codes are filtered by the current organism and
                                // listed without text.
                                case var case21 when case21 == CommonFields.Microbiology.Serotype:
                                    {
                                        UserCodes = new DictionaryEntry[1];
                                        // A null list type compares as empty, so it takes the
                                        // filtered path.
                                        string value = TheDataFields[TheFieldNumber].CodeList.DictListType??"";
                                        if(value == "TABLE")
                                        {
                                            UserCodes = new DictionaryEntry[1];

                                            string userCodeFile = Globals.Laboratory.ConfigurationFile;
                                            bool userCodeFlag = true;
                                            bool extraCodeFlag = false;
                                            RetrieveUserCodes(ref TheFieldNumber, ref TheDataFields, ref Globals.s_applicationConfigPath, ref userCodeFile, ref UserCodes, ref userCodeFlag, ref extraCodeFlag);
                                            Globals.Laboratory.ConfigurationFile = userCodeFile;
                                            // When no codes were found, help text with the
                                            // description, field name and length limit is shown
                                            // instead.
                                            if (Information.UBound(UserCodes, 1) != 0)
                                            {
                                                int end = Information.UBound(UserCodes, 1);
                                                for (i = 1; i <= end; i++)
                                                {
                                                    list.Add(UserCodes[i].DictCalnevioCode.Trim() + "\t" + UserCodes[i].DictFullText);
                                                }
                                            }
                                            else
                                            {
                                                list.Add("");
                                                list.Add(" " + VariableDescription);
                                                list.Add("");
                                                list.Add(" " + ListVariable);
                                                list.Add("");
                                                if (MaxTextLength != 0)
                                                {
                                                    list.Add(" " + Resources.Maximum + ":  " + MaxTextLength + " " + Resources.Characters);
                                                }
                                                ValuesFound = false;
                                            }
                                        }
                                        else
                                        {
                                            string userCodeFile = Globals.Laboratory.ConfigurationFile;
                                            bool userCodeFlag = true;
                                            bool extraCodeFlag = false;
                                            // Same copy-and-write-back of the configuration file
                                            // name as above, since the property cannot be passed
                                            // by ref.
                                            RetrieveUserCodes(ref TheFieldNumber, ref TheDataFields, ref Globals.s_applicationConfigPath, ref userCodeFile, ref UserCodes, ref userCodeFlag, ref extraCodeFlag); Globals.Laboratory.ConfigurationFile = userCodeFile;
                                            if (Information.UBound(UserCodes, 1) != 0)
                                            {
                                                // In this path, the full-text column of each entry
                                                // is compared with organism codes, so it holds the
                                                // organism that a serotype belongs to.
                                                var tempOrgCode = TheCurrentOrganismForSerotype;
                                                IEnumerable<DictionaryEntry> filteredSerotypes;
                                                var tempOrg = new Organism { Code = tempOrgCode };
                                                // MatchOrganism looks the current code up in the
                                                // organism table; GenusCode is read below only when
                                                // this returns true.
                                                var orgMatched = (CodeLookup.MatchOrganism(ref tempOrg, Globals.s_allOrganismsTable));

                                                // Slot 0 is left empty, following the 1-based array
                                                // convention used elsewhere. Slot 1 holds ECO, and
                                                // the set ExpandOrganisms gives for it decides which
                                                // organisms share the serotypes stored under eco.
                                                var ecoliOrganisms = new Organism[2];
                                                ecoliOrganisms[1] = new Organism { Code = "ECO" };
                                                HashSet<string> serotypeOrganismFamily = new HashSet<string>(
                                                    CALNEVIO.modAnalysisRoutines.ExpandOrganisms(ecoliOrganisms)
                                                );

                                                // The checks run in order and the first match wins.
                                                // With no organism chosen, all entries are kept;
                                                // Skip(1) drops the unused slot 0.
                                                if (string.IsNullOrWhiteSpace(tempOrgCode))
                                                {
                                                    filteredSerotypes = UserCodes.Skip(1);
                                                } else if (tempOrgCode == "shi")
                                                {
                                                    // For shi, entries stored under any of these four
                                                    // codes are kept, so all four sets of serotypes are
                                                    // offered together.
                                                    var shigellaSpeciesWithSerotypes = new HashSet<string> { "sha", "shb", "shc", "shd" };
                                                    filteredSerotypes = UserCodes.Skip(1).Where(code => shigellaSpeciesWithSerotypes.Contains(code.DictFullText));
                                                }
                                                else if (orgMatched && tempOrg.GenusCode == "SAL")
                                                {
                                                    // Any matched organism whose genus code is SAL uses
                                                    // the serotypes stored under sal, whatever its own
                                                    // code.
                                                    filteredSerotypes = UserCodes.Skip(1).Where(code => code.DictFullText == "sal");
                                                }
                                                else if (orgMatched && serotypeOrganismFamily.Contains(tempOrgCode))
                                                {
                                                    // A code in the set built from ECO uses the
                                                    // serotypes stored under eco. The set lookup
                                                    // compares case-sensitively with the code as given.
                                                    filteredSerotypes = UserCodes.Skip(1).Where(code =>
                                                        code.DictFullText == "eco");
                                                }
                                                else
                                                {
                                                    // Otherwise an entry is kept only when its text
                                                    // equals the organism code exactly; null on either
                                                    // side compares as empty.
                                                    filteredSerotypes = UserCodes.Skip(1).Where(code => (code.DictFullText??"") == (tempOrgCode ?? ""));
                                                }

                                            // Kept entries are sorted by code and added as the
                                            // code plus a tab with no text, so the box shows only
                                            // serotype codes.
                                            foreach (var code in filteredSerotypes.OrderBy(sero => sero.DictCalnevioCode))
                                            {
                                                list.Add(code.DictCalnevioCode.Trim() + "\t");
                                                
                                            }
                                            }
                                            else
                                            {
                                                list.Add(string.Empty);
                                                list.Add(" " + VariableDescription);
                                                list.Add(string.Empty);
                                                list.Add(" " + ListVariable);
                                                list.Add(string.Empty);
                                                if (MaxTextLength != 0)
                                                {
                                                    list.Add(" " + Resources.Maximum + ":  " + MaxTextLength + " " + Resources.Characters);
                                                }
                                                ValuesFound = false;
                                            }

                                        }

                                        break;
                                    }

                                // Any other field takes its codes from the laboratory
                                // configuration for the field at TheFieldNumber. If none are
                                // found, help text is shown and the caller is told there are no
                                // values.
                                default:
                                    {
                                        UserCodes = new DictionaryEntry[1];
                                        string tempConfigurationFile = Globals.Laboratory.ConfigurationFile;
                                        bool userCodeFlag = true;
                                        bool extraCodeFlag = false;
                                        RetrieveUserCodes(ref TheFieldNumber, ref TheDataFields, ref Globals.s_applicationConfigPath, ref tempConfigurationFile, ref UserCodes, ref userCodeFlag, ref extraCodeFlag);
                                        // Written back so that a change RetrieveUserCodes makes to
                                        // the file name persists for later calls.
                                        Globals.Laboratory.ConfigurationFile = tempConfigurationFile;
                                        if (Information.UBound(UserCodes, 1) != 0)
                                        {
                                            int end = Information.UBound(UserCodes, 1);
                                            for (i = 1; i <= end; i++)
                                            {
                                                list.Add(UserCodes[i].DictCalnevioCode.Trim() + "\t" + UserCodes[i].DictFullText);
                                            }
                                        }
                                        else
                                        {
                                            list.Add(string.Empty);
                                            list.Add(" " + VariableDescription);
                                            list.Add(string.Empty);
                                            list.Add(" " + ListVariable);
                                            list.Add(string.Empty);
                                            if (MaxTextLength != 0)
                                            {
                                                list.Add(" " + Resources.Maximum + ":  " + MaxTextLength + " " + Resources.Characters);
                                            }
                                            ValuesFound = false;
                                        }

                                        break;
                                    }
                            }

                            break;
                        }
                }

                // Update the TAG property of the List Control. This is to preserve the original list values.
                if (DataGrid is object)
                {
                    // The grid receives the list only when it holds codes, and the DataTable it is
                    // already bound to is refilled from that list. With help text, the Tag is
                    // cleared and the table is left unchanged.
                    if (ValuesFound)
                    {
                        DataGrid.Tag = list;
                        // The cast requires the grid's data source to be a DataTable. Any other
                        // source throws here, and the catch below reports it.
                        var TheData = (DataTable)DataGrid.DataSource;
                        PopulateDataTableWithCodeList(TheData, list);
                    }
                    else
                        DataGrid.Tag = null;
                }
                // The list box always receives the list, whether codes or help text, and the same
                // instance serves as both its Tag and its DataSource.
                if ((ListControl != null))
                {
                    ListControl.Tag = list;
                    ListControl.DataSource = list;
                }

                return ValuesFound;
            }
            catch (Exception ex)
            {
                // Errors go to the shared handler under this method's name and the module name.
                // The method then returns false, so the caller treats the field as having no
                // values, and the controls may not have been updated.
                bool handled = false;
                modMiscellaneous.SystemErrorHandler(ex, "UpdateValueList", ModuleName, false, ref handled, false);
                return false;
            }
        }
    }
}
