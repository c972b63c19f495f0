/*
 * Fills a Windows Forms list box with the values that a chosen import field may take, so the user
 * can see which codes stand for which meanings. Most entries are a single string made of a code, a
 * tab and a display text; date fields get a few lines of help text instead. When a field's code
 * list is set up as a table or file, the user's own dictionary is read first, and if it yields any
 * entry nothing else is added. Otherwise a switch on the field's variable name picks a built-in
 * list, drawn from shared Globals arrays, default code lists, translated resources or fixed codes,
 * and ends with the caller's own code and description arrays. Any exception goes to the program's
 * central error handler, and the list box keeps whatever entries were added before the failure.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        /// <summary>
        /// Rebuilds TheListBox for the field at TheFieldNumber in Globals.BacLinkFields, choosing
        /// the list mostly by ListVariable, the field's variable name. VariableType matters only
        /// when it is exactly "Date". SourceType picks between the human, animal, food and default
        /// variants of some lists. An ExtendedList of 1 shows the full specimen and organism lists
        /// instead of the short ones. SetBreakpoints swaps in a smaller organism group list.
        /// TheCodeListCodes and TheCodeListDescriptions are read only when no other case matches.
        /// Nothing is returned; the list box items are the result.
        /// </summary>
        public static void UpdateValueList(int TheFieldNumber, string ListVariable, string VariableType,
                                           string VariableDescription, ref ListBox TheListBox, int ExtendedList,
                                           string SourceType, bool SetBreakpoints, string[] TheCodeListCodes,
                                           string[] TheCodeListDescriptions)
        {
            // Shared loop counter for every indexed loop below; each loop sets it back to 1, so no
            // value carries over between cases.
            int argIndex4 = 0;
            string StrCode = string.Empty;
            // Filled by RetrieveUserCodes through a ref argument; this empty array stays in place
            // when the TABLE/FILE path is not taken.
            DictionaryInfoEntry[] ImportDictFields = new DictionaryInfoEntry[0];
            string AbxCode = string.Empty;
            string AbxName = string.Empty;
            string AbxGuidelines = string.Empty;
            string AbxPotency = string.Empty;
            // These four flags make sure each special antibiotic pseudo-entry (beta-lactamase,
            // ESBL, inducible clindamycin, carbapenem) is inserted at most once per call while the
            // antibiotic rows are scanned.
            var AbxSigEntered_Ind_Clinda = default(bool);
            var AbxSigEntered_Beta = default(bool);
            var AbxSigEntered_ESBL = default(bool);
            var AbxSigEntered_Carbapenem = default(bool);
            // Only the organism case sets this; its value chooses between a three-column and a
            // two-column organism line.
            string Lang = string.Empty;
            try
            {
                // Every call starts from an empty list. The item count check after the user
                // dictionary depends on this, because any item present at that point must have
                // come from the dictionary.
                TheListBox.Items.Clear();
                // A null VariableType is compared as an empty string, so it never matches and goes
                // down the code list path.
                if ((VariableType ?? "") == "Date")
                {
                    // Date fields have no code list, so the box shows an information block
                    // instead: a blank line, the indented description, another blank line and the
                    // indented variable name.
                    TheListBox.Items.Add(string.Empty);
                    TheListBox.Items.Add(" " + VariableDescription);
                    TheListBox.Items.Add(string.Empty);
                    TheListBox.Items.Add(" " + ListVariable);
                    // When the date field is the date of birth, the formula linking age, specimen
                    // date and date of birth is added, so the user sees how age is worked out from
                    // it.
                    if ((ListVariable ?? "") == (CommonFields.Origin.DateOfBirth ?? ""))
                    {
                        TheListBox.Items.Add(string.Empty);
                        TheListBox.Items.Add(" [" + DynamicTranslator.DataField("Age") + "] = [" + DynamicTranslator.DataField("Specimen Date") + "] - [" + DynamicTranslator.DataField("Date Of birth") + "]");
                    }
                }
                else
                {
                    // The dictionary list type comes from the field's export settings. It is
                    // compared after ToUpperInvariant, so "table", "Table" and "TABLE" all take
                    // the user dictionary path, while a null or empty type skips it.
                    string listType = Globals.BacLinkFields[TheFieldNumber].ExportField.CodeList.DictListType;
                    if (!string.IsNullOrEmpty(listType) &&
                        Enumerable.Contains(new[] { "TABLE", "FILE" }, listType.ToUpperInvariant()))
                    {
                        CodeListDictionaryConfiguration.FormModes argFormMode = CodeListDictionaryConfiguration.FormModes.CodeList;
                        var argTheGeneralFilesPath = Globals.ValidEntriesTempFile;
                        var argIfAvailableOnly = true;
                        var argCaseSensitive = false;
                        // RetrieveUserCodes writes the retrieved entries into ImportDictFields
                        // through its ref parameter. The other ref values are locals, so any
                        // change the call makes to them stays inside this method.
                        // Globals.TemporaryFilesPath is passed directly.
                        CodeFileLibrary.RetrieveUserCodes(TheFieldNumber, argFormMode, ref Globals.TemporaryFilesPath, ref argTheGeneralFilesPath, ref ImportDictFields, ref argIfAvailableOnly, ref argCaseSensitive);
                        // Element 0 is not a code entry and is skipped, so a result with one
                        // element or fewer adds no items. For example, three elements give at most
                        // two lines.
                        if (Enumerable.Count(ImportDictFields) > 1)
                        {
                            foreach (DictionaryInfoEntry Field in Enumerable.Skip(ImportDictFields, 1))
                            {
                                // Entries with a blank CALNEVIO code are left out; they could not be
                                // mapped to a value.
                                if (!string.IsNullOrWhiteSpace(Field.DictCalnevioCode))
                                {
                                    // The code and the full text are joined with a tab, in the
                                    // same two-column form that the built-in lists use.
                                    TheListBox.Items.Add(Field.DictCalnevioCode + "\t" + Field.DictFullText);
                                }
                            }
                        }

                        // If the dictionary gave at least one usable entry, that is the whole
                        // list. If every entry had a blank code, the built-in list for the
                        // variable is shown instead.
                        if (TheListBox.Items.Count > 0)
                            return;
                    }

                    // Each field is matched against a variable name held in CommonFields or
                    // VetFields, or against a literal name; a null name on either side is compared
                    // as an empty string. Cases are tried in the order written, which matters
                    // where two cases share a name and differ only by a when guard.
                    switch (ListVariable ?? "")
                    {
                        // Origin uses four one-letter codes whose texts come from the translated
                        // resources.
                        case var case0 when case0 == (CommonFields.Hidden.Origin ?? ""):
                            {
                                TheListBox.Items.Add("h" + "\t" + TorroTec_Resources.Resources.Human);
                                TheListBox.Items.Add("a" + "\t" + TorroTec_Resources.Resources.Animal);
                                TheListBox.Items.Add("f" + "\t" + TorroTec_Resources.Resources.Food);
                                TheListBox.Items.Add("e" + "\t" + TorroTec_Resources.Resources.Environment);
                                break;
                            }

                        case var case7 when case7 == (CommonFields.Origin.Age ?? ""):
                            {
                                // Age takes free-form values, so the box shows how to write them
                                // rather than listing codes. A bare number means years, and the
                                // suffixes m, d and w mark months, days and weeks, as in 3m for
                                // three months. The age formula comes last.
                                TheListBox.Items.Add(string.Empty);
                                TheListBox.Items.Add("  " + DynamicTranslator.DataField("Age"));
                                TheListBox.Items.Add(string.Empty);
                                TheListBox.Items.Add("  " + TorroTec_Resources.Resources.Years + ":   1,2,3,...");
                                TheListBox.Items.Add("  " + TorroTec_Resources.Resources.Months + ":  1m,2m,3m,...,11m");
                                TheListBox.Items.Add("  " + TorroTec_Resources.Resources.Days + ":    1d,2d,3d,...,30d");
                                TheListBox.Items.Add("  " + TorroTec_Resources.Resources.Weeks + ":   1w,2w,3w,...,51w");
                                TheListBox.Items.Add(string.Empty);
                                TheListBox.Items.Add("  " + "[" + DynamicTranslator.DataField("Age") + "] = [" + DynamicTranslator.DataField("Specimen date") + "] - [" + DynamicTranslator.DataField("Date of birth") + "]");
                                break;
                            }

                        case var case8 when case8 == (CommonFields.Origin.Sex ?? ""):
                            {
                                // The upper bound is Length - 1 and the loop starts at 1, so entry
                                // 0 of the default list is never shown. With four entries, indices
                                // 1 to 3 are listed.
                                int argIndex = SexCategories.DefaultList(Globals.ApplicationCodePath).Length - 1;
                                for (argIndex4 = 1; argIndex4 <= argIndex; argIndex4++)
                                {
                                    // The default list is fetched again on each pass, and its
                                    // element is read by reference rather than copied into a
                                    // local.
                                    ref CodeText argParams = ref SexCategories.DefaultList(Globals.ApplicationCodePath)[argIndex4];
                                    TheListBox.Items.Add(argParams.Code + "\t" + argParams.TextDisplay);
                                }

                                break;
                            }

                        case var case9 when case9 == (CommonFields.Location.Ward ?? ""):
                            {
                                // Locations is read from index 1 up to its upper bound; slot 0 is
                                // not shown.
                                int argIndex1 = (int)Information.UBound(Globals.Locations, 1);
                                for (argIndex4 = 1; argIndex4 <= argIndex1; argIndex4++)
                                {
                                    // The code and the full name are both shown only when they
                                    // differ. When they are equal, or both null, the line holds
                                    // just the trimmed code and a tab, so the name is not
                                    // repeated. The code is trimmed; the name is not.
                                    if ((Globals.Locations[argIndex4].CalnevioCode ?? "") != (Globals.Locations[argIndex4].FullName ?? ""))
                                    {
                                        TheListBox.Items.Add(Strings.Trim(Globals.Locations[argIndex4].CalnevioCode) + "\t" + Globals.Locations[argIndex4].FullName);
                                    }
                                    else
                                    {
                                        TheListBox.Items.Add(Strings.Trim(Globals.Locations[argIndex4].CalnevioCode) + "\t");
                                    }
                                }

                                break;
                            }

                        case var case10 when case10 == (CommonFields.Location.Institution ?? ""):
                            {
                                // Institution entries are added as they stand, with no code column
                                // or tab added here; index 0 is skipped like the other global
                                // arrays.
                                int argIndex2 = (int)Information.UBound(Globals.Institutions, 1);
                                for (argIndex4 = 1; argIndex4 <= argIndex2; argIndex4++)
                                {
                                    TheListBox.Items.Add(Globals.Institutions[argIndex4]);
                                }

                                break;
                            }

                        case var case11 when case11 == (CommonFields.Location.Department ?? ""):
                            {
                                // A length of 2 or more means the array holds at least one
                                // department past the unused slot 0. With fewer, the default
                                // department types are listed instead, again without their first
                                // element.
                                if (Globals.Departments.Length >= 2)
                                {
                                    int argIndex3 = (int)Information.UBound(Globals.Departments, 1);
                                    for (argIndex4 = 1; argIndex4 <= argIndex3; argIndex4++)
                                    {
                                        TheListBox.Items.Add(Globals.Departments[argIndex4]);
                                    }
                                }
                                else
                                {
                                    // Each default department type supplies a code and a display
                                    // text, joined by a tab like the other lists.
                                    foreach (var Dept in Enumerable.Skip(DepartmentTypes.DefaultList(Globals.ApplicationCodePath), 1))
                                        TheListBox.Items.Add(Dept.Code + "\t" + Dept.TextDisplay);
                                }

                                break;
                            }

                        case var case12 when case12 == (CommonFields.Location.WardType ?? ""):
                            {
                                // SourceType must match exactly in upper case. "Human", null or
                                // any other value gets the default location types.
                                switch (SourceType ?? "")
                                {
                                    case "HUMAN":
                                        {
                                            CodeListLibrary.AddCodesToListBox(LocationTypes.Human(Globals.ApplicationCodePath), TheListBox);
                                            break;
                                        }
                                    case "ANIMAL":
                                        {
                                            CodeListLibrary.AddCodesToListBox(LocationTypes.Animal(Globals.ApplicationCodePath), TheListBox);
                                            break;
                                        }
                                    case "FOOD":
                                        {
                                            CodeListLibrary.AddCodesToListBox(LocationTypes.Food(Globals.ApplicationCodePath), TheListBox);
                                            break;
                                        }
                                    default:
                                        {
                                            CodeListLibrary.AddCodesToListBox(LocationTypes.DefaultList(Globals.ApplicationCodePath), TheListBox);
                                            break;
                                        }
                                }

                                break;
                            }

                        case var case13 when case13 == (VetFields.AnimalSpecies ?? ""):
                            {
                                CodeListLibrary.AddCodesToListBox(AnimalSpecies.DefaultList(Globals.ApplicationCodePath, true), TheListBox);
                                break;
                            }

                        // These three variable names all take their values from the same animal
                        // type list.
                        case "ANIM_TYPE":
                        case "TYPE_ORIG":
                        case "CATEGORY":
                            {
                                CodeListLibrary.AddCodesToListBox(AnimalTypes.DefaultList(Globals.ApplicationCodePath), TheListBox);
                                break;
                            }

                        case "FOOD_CAT":
                            {
                                // ImportDictFields is reset to a single empty slot before the user
                                // codes are read for this field, so nothing from the TABLE/FILE
                                // path above is reused. If the call leaves it at one element,
                                // UBound is 0 and the loop adds nothing.
                                ImportDictFields = new DictionaryInfoEntry[1];
                                CodeListDictionaryConfiguration.FormModes argFormModeFood = CodeListDictionaryConfiguration.FormModes.CodeList;
                                var argTheGeneralFilesPathFood = Globals.ValidEntriesTempFile;
                                var argIfAvailableOnlyFood = true;
                                var argCaseSensitiveFood = false;
                                CodeFileLibrary.RetrieveUserCodes(TheFieldNumber, argFormModeFood, ref Globals.TemporaryFilesPath, ref argTheGeneralFilesPathFood, ref ImportDictFields, ref argIfAvailableOnlyFood, ref argCaseSensitiveFood);
                                int argIndexL = (int)Information.UBound(ImportDictFields, 1);
                                for (argIndex4 = 1; argIndex4 <= argIndexL; argIndex4++)
                                {
                                    // Unlike the dictionary path above, entries with a blank code
                                    // are still added here; only the code is trimmed.
                                    TheListBox.Items.Add(Strings.Trim(ImportDictFields[argIndex4].DictCalnevioCode) + "\t" + ImportDictFields[argIndex4].DictFullText);
                                }

                                break;
                            }

                        case var case1 when case1 == (CommonFields.Origin.PatientType ?? ""):
                            {
                                // Only HUMAN and ANIMAL have their own patient type lists. FOOD
                                // and every other source type get the default list.
                                switch (SourceType ?? "")
                                {
                                    case "HUMAN":
                                        {
                                            CodeListLibrary.AddCodesToListBox(PatientTypes.Human, TheListBox);
                                            break;
                                        }
                                    case "ANIMAL":
                                        {
                                            CodeListLibrary.AddCodesToListBox(PatientTypes.Animal, TheListBox);
                                            break;
                                        }
                                    default:
                                        {
                                            CodeListLibrary.AddCodesToListBox(PatientTypes.DefaultList, TheListBox);
                                            break;
                                        }
                                }

                                break;
                            }

                        case "SEX_CATEG":
                            {
                                // SEX_CATEG is matched by its literal name and filled through
                                // AddCodesToListBox from the same default sex list that the Sex
                                // field lists by index above.
                                CodeListLibrary.AddCodesToListBox(SexCategories.DefaultList(Globals.ApplicationCodePath), TheListBox);
                                break;
                            }

                        case var case2 when case2 == (CommonFields.Specimen.SpecimenType ?? ""):
                            {
                                int argIndexL1 = (int)Information.UBound(Globals.CalnevioSpecimens, 1);
                                for (argIndex4 = 1; argIndex4 <= argIndexL1; argIndex4++)
                                {
                                    var argParams1 = Globals.CalnevioSpecimens[argIndex4];
                                    // With ExtendedList equal to 1 every specimen is listed. With
                                    // any other value, only specimens whose ShortList converts to
                                    // true under Visual Basic conversion rules are listed. Index 0
                                    // is skipped.
                                    if (ExtendedList == 1 || Conversions.ToBoolean(argParams1.ShortList))
                                        TheListBox.Items.Add(Strings.Trim(argParams1.SpecimenCode) + "\t" + argParams1.SpecimenName);
                                }

                                break;
                            }

                        case var case3 when case3 == (CommonFields.Specimen.Reason ?? ""):
                            {
                                CodeListLibrary.AddCodesToListBox(SpecimenReasons.DefaultList(Globals.ApplicationCodePath), TheListBox);
                                break;
                            }

                        case var case4 when case4 == (CommonFields.Microbiology.Organism ?? ""):
                            {
                                Lang = "English";
                                int argIndexL2 = (int)Information.UBound(Globals.CalnevioOrganisms, 1);
                                for (argIndex4 = 1; argIndex4 <= argIndexL2; argIndex4++)
                                {
                                    var argParams2 = Globals.CalnevioOrganisms[argIndex4];
                                    // This follows the specimen test, using the common-organism
                                    // flag to decide what goes on the short list.
                                    if (ExtendedList == 1 || argParams2.CalnevioOrganismCommon)
                                    {
                                        if ((Lang ?? "") == "Chinese, Simplified")
                                        {
                                            TheListBox.Items.Add(Strings.Trim(argParams2.CalnevioOrganismCode) + "\t" + argParams2.CalnevioOrganismName + "\t" + DynamicTranslator.Organism(argParams2.CalnevioOrganismName));
                                        }
                                        else
                                        {
                                            // The code is trimmed, and the organism name is passed
                                            // through DynamicTranslator.Organism to form the
                                            // description column.
                                            TheListBox.Items.Add(Strings.Trim(argParams2.CalnevioOrganismCode) + "\t" + DynamicTranslator.Organism(argParams2.CalnevioOrganismName));
                                        }
                                    }
                                }

                                break;
                            }

                        // This guarded case must stay ahead of the unguarded ORGANISMGROUPS case
                        // below. When SetBreakpoints is true it gives the breakpoint organism
                        // groups; otherwise control falls through to the general list.
                        case "ORGANISMGROUPS" when SetBreakpoints:
                            {
                                TheListBox.Items.Add(OrganismGroups.GramNegativeOrganisms.Code + "\t" + TorroTec_Resources.Resources.GramNegativeOrganisms);
                                TheListBox.Items.Add(OrganismGroups.GramPositiveOrganisms.Code + "\t" + TorroTec_Resources.Resources.GramPositiveOrganisms);
                                TheListBox.Items.Add(OrganismGroups.Anaerobes.Code + "\t" + TorroTec_Resources.Resources.Anaerobes);
                                // AN- and AN+ combine the anaerobe text with the Gram sign, so
                                // each description is two resource strings joined by a comma.
                                TheListBox.Items.Add("AN-" + "\t" + TorroTec_Resources.Resources.Anaerobes + ", " + TorroTec_Resources.Resources.GramNegative);
                                TheListBox.Items.Add("AN+" + "\t" + TorroTec_Resources.Resources.Anaerobes + ", " + TorroTec_Resources.Resources.GramPositive);
                                // The remaining entries are three-letter genus or group codes,
                                // with names translated by DynamicTranslator.Organism.
                                TheListBox.Items.Add("ACI" + "\t" + DynamicTranslator.Organism("Acinetobacter sp."));
                                TheListBox.Items.Add("BAC" + "\t" + DynamicTranslator.Organism("Bacteroides sp."));
                                TheListBox.Items.Add("CAM" + "\t" + DynamicTranslator.Organism("Campylobacter sp."));
                                TheListBox.Items.Add("COR" + "\t" + DynamicTranslator.Organism("Corynebacterium sp."));
                                TheListBox.Items.Add("ENB" + "\t" + DynamicTranslator.Organism("Enterobacter sp."));
                                TheListBox.Items.Add("ENT" + "\t" + DynamicTranslator.Organism("Enterococcus sp."));
                                TheListBox.Items.Add("HAE" + "\t" + DynamicTranslator.Organism("Haemophilus sp."));
                                TheListBox.Items.Add("KLE" + "\t" + DynamicTranslator.Organism("Klebsiella sp."));
                                TheListBox.Items.Add("PSE" + "\t" + DynamicTranslator.Organism("Pseudomonas sp."));
                                TheListBox.Items.Add("SHI" + "\t" + DynamicTranslator.Organism("Shigella sp."));
                                TheListBox.Items.Add("SAL" + "\t" + DynamicTranslator.Organism("Salmonella sp."));
                                TheListBox.Items.Add("STA" + "\t" + DynamicTranslator.Organism("Staphylococcus sp."));
                                TheListBox.Items.Add("SCN" + "\t" + DynamicTranslator.Organism("Staphylococcus, coagulase negative"));
                                TheListBox.Items.Add("STR" + "\t" + DynamicTranslator.Organism("Streptococcus sp."));
                                TheListBox.Items.Add("SVI" + "\t" + DynamicTranslator.Organism("Streptococcus viridans"));
                                break;
                            }

                        case "ORGANISMGROUPS":
                            {
                                // The list opens with an all-organisms entry, then the broad
                                // groups, then genus and complex codes. Several codes here, such
                                // as AC- and EN-, differ from the breakpoint list above for the
                                // same genus, so the two lists are not interchangeable.
                                StrCode = "ALL";
                                TheListBox.Items.Add(StrCode + "\t" + TorroTec_Resources.Resources.AllOrganisms);
                                TheListBox.Items.Add(OrganismGroups.GramPositiveOrganisms.Code + "\t" + TorroTec_Resources.Resources.GramPositiveOrganisms);
                                TheListBox.Items.Add(OrganismGroups.GramNegativeOrganisms.Code + "\t" + TorroTec_Resources.Resources.GramNegativeOrganisms);
                                TheListBox.Items.Add("EBC" + "\t" + TorroTec_Resources.Resources.Enterobacterales);
                                TheListBox.Items.Add("NFR" + "\t" + TorroTec_Resources.Resources.NonfermentingGramNegativeRods);
                                TheListBox.Items.Add(OrganismGroups.Anaerobes.Code + "\t" + TorroTec_Resources.Resources.AllAnaerobes);
                                TheListBox.Items.Add(OrganismGroups.Mycobacteria.Code + "\t" + TorroTec_Resources.Resources.AllMycobacteria);
                                TheListBox.Items.Add(OrganismGroups.Fungi.Code + "\t" + TorroTec_Resources.Resources.AllFungi);
                                TheListBox.Items.Add(OrganismGroups.Parasites.Code + "\t" + TorroTec_Resources.Resources.AllParasites);
                                TheListBox.Items.Add("CMS" + "\t" + TorroTec_Resources.Resources.CommonCommensals);
                                TheListBox.Items.Add("AC-" + "\t" + DynamicTranslator.Organism("Acinetobacter sp."));
                                TheListBox.Items.Add("AEC" + "\t" + DynamicTranslator.Organism("Aerococcus sp."));
                                TheListBox.Items.Add("AER" + "\t" + DynamicTranslator.Organism("Aeromonas sp."));
                                TheListBox.Items.Add("BCS" + "\t" + DynamicTranslator.Organism("Bacillus sp."));
                                TheListBox.Items.Add("BAC" + "\t" + DynamicTranslator.Organism("Bacteroides sp."));
                                TheListBox.Items.Add("BUK" + "\t" + DynamicTranslator.Organism("Burkholderia sp."));
                                TheListBox.Items.Add("BCX" + "\t" + DynamicTranslator.Organism("Burkholderia cepacia complex"));
                                TheListBox.Items.Add("CAM" + "\t" + DynamicTranslator.Organism("Campylobacter sp."));
                                TheListBox.Items.Add("CAN" + "\t" + DynamicTranslator.Organism("Candida sp."));
                                TheListBox.Items.Add("CI-" + "\t" + DynamicTranslator.Organism("Citrobacter sp."));
                                TheListBox.Items.Add("COR" + "\t" + DynamicTranslator.Organism("Corynebacterium sp."));
                                TheListBox.Items.Add("EN-" + "\t" + DynamicTranslator.Organism("Enterobacter sp."));
                                TheListBox.Items.Add("ENT" + "\t" + DynamicTranslator.Organism("Enterococcus sp."));
                                TheListBox.Items.Add("ESC" + "\t" + DynamicTranslator.Organism("Escherichia sp."));
                                TheListBox.Items.Add("FLA" + "\t" + DynamicTranslator.Organism("Flavobacterium sp."));
                                TheListBox.Items.Add("FRA" + "\t" + DynamicTranslator.Organism("Francisella sp."));
                                TheListBox.Items.Add("HA-" + "\t" + DynamicTranslator.Organism("Haemophilus sp."));
                                TheListBox.Items.Add("KL-" + "\t" + DynamicTranslator.Organism("Klebsiella sp."));
                                TheListBox.Items.Add("LIS" + "\t" + DynamicTranslator.Organism("Listeria sp."));
                                TheListBox.Items.Add("MO-" + "\t" + DynamicTranslator.Organism("Moraxella sp."));
                                TheListBox.Items.Add("MOR" + "\t" + DynamicTranslator.Organism("Morganella sp."));
                                TheListBox.Items.Add("MYC" + "\t" + DynamicTranslator.Organism("Mycobacterium sp."));
                                TheListBox.Items.Add("MAX" + "\t" + DynamicTranslator.Organism("Mycobacterium avium complex"));
                                TheListBox.Items.Add("MTX" + "\t" + DynamicTranslator.Organism("Mycobacterium tuberculosis complex"));
                                TheListBox.Items.Add("SGM" + "\t" + DynamicTranslator.Organism("Other slow-growing Mycobacteria"));
                                TheListBox.Items.Add("RGM" + "\t" + DynamicTranslator.Organism("Rapidly-growing Mycobacteria"));
                                TheListBox.Items.Add("NE-" + "\t" + DynamicTranslator.Organism("Neisseria sp."));
                                TheListBox.Items.Add("PR-" + "\t" + DynamicTranslator.Organism("Proteus sp."));
                                TheListBox.Items.Add("PRV" + "\t" + DynamicTranslator.Organism("Providencia sp."));
                                TheListBox.Items.Add("PS-" + "\t" + DynamicTranslator.Organism("Pseudomonas sp."));
                                TheListBox.Items.Add("SAL" + "\t" + DynamicTranslator.Organism("Salmonella sp."));
                                TheListBox.Items.Add("SE-" + "\t" + DynamicTranslator.Organism("Serratia sp."));
                                TheListBox.Items.Add("SHI" + "\t" + DynamicTranslator.Organism("Shigella sp."));
                                TheListBox.Items.Add("STA" + "\t" + DynamicTranslator.Organism("Staphylococcus sp."));
                                TheListBox.Items.Add("SCN" + "\t" + DynamicTranslator.Organism("Staphylococcus, coagulase negative"));
                                TheListBox.Items.Add("STE" + "\t" + DynamicTranslator.Organism("Stenotrophomonas sp."));
                                TheListBox.Items.Add("STR" + "\t" + DynamicTranslator.Organism("Streptococcus sp."));
                                TheListBox.Items.Add("SVI" + "\t" + DynamicTranslator.Organism("Streptococcus viridans"));
                                TheListBox.Items.Add("BS-" + "\t" + DynamicTranslator.Organism("Streptococcus, beta-hemolytic"));
                                TheListBox.Items.Add("VI-" + "\t" + DynamicTranslator.Organism("Vibrio sp."));
                                TheListBox.Items.Add("YER" + "\t" + DynamicTranslator.Organism("Yersinia sp."));
                                break;
                            }

                        // The default organism type codes come first, and protozoa and helminths
                        // are appended after them with their one-letter codes.
                        case var case6 when case6 == (CommonFields.Hidden.OrganismType ?? ""):
                            {
                                CodeListLibrary.AddCodesToListBox(OrganismTypeCodes.DefaultList, TheListBox);
                                TheListBox.Items.Add("p" + "\t" + TorroTec_Resources.Resources.Protozoa);
                                TheListBox.Items.Add("h" + "\t" + TorroTec_Resources.Resources.Helminths);
                                break;
                            }

                        // All of these resistance and screening test fields, whether matched by
                        // CommonFields names or by literal names, share the same two-value list of
                        // + and -.
                        case var case34 when case34 == (CommonFields.Microbiology.BetaLactamase ?? "") || case34 == (CommonFields.Microbiology.ESBL ?? ""):
                        case "OXA_SCREEN":
                        case "MLS_DTEST":
                        case "DTEST_ERY":
                        case var case35 when case35 == (CommonFields.Microbiology.MRSA ?? "") || case35 == (CommonFields.Microbiology.VRE ?? "") || case35 == (CommonFields.Microbiology.MrsaScreeningTest ?? "") || case35 == (CommonFields.Microbiology.InducibleClindamycinResistance ?? "") || case35 == (CommonFields.Microbiology.BLNAR ?? "") || case35 == (CommonFields.Microbiology.CarbapenemResistance ?? "") || case35 == (CommonFields.Microbiology.AmpC ?? ""):
                            {
                                TheListBox.Items.Add("+" + "\t" + TorroTec_Resources.Resources.Positive);
                                TheListBox.Items.Add("-" + "\t" + TorroTec_Resources.Resources.Negative);
                                break;
                            }

                        case var case36 when case36 == (CommonFields.Microbiology.TestMethod ?? ""):
                            {
                                // For the test method, the translated method name itself sits in
                                // the code column and the text after the tab is empty.
                                TheListBox.Items.Add(TorroTec_Resources.Resources.DiskDiffusion + "\t" + string.Empty);
                                TheListBox.Items.Add(TorroTec_Resources.Resources.MIC + "\t" + string.Empty);
                                TheListBox.Items.Add(TorroTec_Resources.Resources.Etest + "\t" + string.Empty);
                                break;
                            }

                        case "ANTIBIOTIC":
                            {
                                // The first line has an empty code column and stands for the
                                // user-defined antibiotic choice.
                                TheListBox.Items.Add("\t" + "(User-defined antibiotic)");
                                foreach (DataRow row in Globals.AntibioticsTable.Rows)
                                {
                                    // Each row's code, translated name, guidelines and potency are
                                    // read through NullSafeString, so a null cell becomes a string
                                    // and does not stop the loop.
                                    AbxCode = DatabaseHelper.NullSafeString(row["CALNEVIO_ABX_CODE"]);
                                    AbxName = DynamicTranslator.Antibiotic(DatabaseHelper.NullSafeString(row["ANTIBIOTIC"]));
                                    AbxGuidelines = DatabaseHelper.NullSafeString(row["GUIDELINES"]);
                                    AbxPotency = DatabaseHelper.NullSafeString(row["POTENCY"]);

                                    // Special entries are slotted in by name. The first row with a
                                    // code whose name sorts after the pseudo-entry's text,
                                    // compared without regard to case, has that entry added just
                                    // before it. With rows "Amikacin" then "Ceftazidime", BETA
                                    // goes in before Ceftazidime. If no such row exists, the entry
                                    // is not added at all.
                                    if (!string.IsNullOrEmpty(AbxCode) && Strings.StrComp(AbxName, DynamicTranslator.DataField("Beta-lactamase"), CompareMethod.Text) > 0 && !AbxSigEntered_Beta)
                                    {
                                        TheListBox.Items.Add("BETA" + "\t" + DynamicTranslator.DataField("Beta-lactamase"));
                                        AbxSigEntered_Beta = true;
                                    }

                                    if (!string.IsNullOrEmpty(AbxCode) && Strings.StrComp(AbxName, DynamicTranslator.DataField("ESBL"), CompareMethod.Text) > 0 && !AbxSigEntered_ESBL)
                                    {
                                        TheListBox.Items.Add("ESBL" + "\t" + DynamicTranslator.DataField("ESBL"));
                                        AbxSigEntered_ESBL = true;
                                    }

                                    if (!string.IsNullOrEmpty(AbxCode) && Strings.StrComp(AbxName, DynamicTranslator.DataField("Inducible clindamycin resistance"), CompareMethod.Text) > 0 && !AbxSigEntered_Ind_Clinda)
                                    {
                                        TheListBox.Items.Add("INDUC_CLI" + "\t" + DynamicTranslator.DataField("Inducible clindamycin resistance"));
                                        AbxSigEntered_Ind_Clinda = true;
                                    }

                                    if (!string.IsNullOrEmpty(AbxCode) && Strings.StrComp(AbxName, TorroTec_Resources.Resources.CarbapenemResistance, CompareMethod.Text) > 0 && !AbxSigEntered_Carbapenem)
                                    {
                                        TheListBox.Items.Add("CARBAPENEM" + "\t" + TorroTec_Resources.Resources.CarbapenemResistance);
                                        AbxSigEntered_Carbapenem = true;
                                    }

                                    // The code column is the antibiotic code with the short
                                    // potency appended. AbxPotency is passed by ref, and C#
                                    // evaluates arguments left to right, so MakeFullAntibioticName
                                    // receives whatever MakeShortPotency left in it.
                                    TheListBox.Items.Add(AbxCode + Misc.MakeShortPotency(ref AbxPotency) + "\t" + CodeLookup.MakeFullAntibioticName(AbxName, AbxGuidelines, AbxPotency));
                                }

                                break;
                            }

                        case "ANTIBIOTIC RESULT":
                            {
                                TheListBox.Items.Add("R" + "\t" + TorroTec_Resources.Resources.Resistant);
                                TheListBox.Items.Add("I" + "\t" + TorroTec_Resources.Resources.Intermediate);
                                TheListBox.Items.Add("S" + "\t" + TorroTec_Resources.Resources.Susceptible);
                                TheListBox.Items.Add("SDD" + "\t" + TorroTec_Resources.Resources.SusceptibleDoseDependent);
                                TheListBox.Items.Add("NS" + "\t" + TorroTec_Resources.Resources.NonSusceptible);
                                TheListBox.Items.Add("WT" + "\t" + TorroTec_Resources.Resources.WildType);
                                TheListBox.Items.Add("NWT" + "\t" + TorroTec_Resources.Resources.NonWildType);
                                break;
                            }

                        case var case55 when case55 == (VetFields.MarketCategory ?? ""):
                            {
                                CodeListLibrary.AddCodesToListBox(MarketCategories.DefaultList(Globals.ApplicationCodePath), TheListBox);
                                break;
                            }

                        // Any other variable name falls back to the caller's arrays, starting at
                        // index 1. The loop bound comes from TheCodeListCodes, so
                        // TheCodeListDescriptions needs at least as many slots. A shorter one
                        // throws here, and the catch reports it while keeping the lines already
                        // added.
                        default:
                            {
                                int argIndex16 = (int)Information.UBound(TheCodeListCodes, 1);
                                for (argIndex4 = 1; argIndex4 <= argIndex16; argIndex4++)
                                {
                                    TheListBox.Items.Add(TheCodeListCodes[argIndex4] + "\t" + TheCodeListDescriptions[argIndex4]);
                                }

                                break;
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is handed to MainModule.SystemErrorHandler together with the method
                // and module names. The list box is left with whatever entries were added before
                // the failure.
                var argblnMainHandler = false;
                MainModule.SystemErrorHandler(ex, "UpdateValueList", ModuleName, false, ref argblnMainHandler);
            }
        }
    }
}
