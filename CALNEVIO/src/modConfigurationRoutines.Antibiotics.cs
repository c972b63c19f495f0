/*
 * Builds and interprets the antibiotic side of the laboratory configuration from the shared
 * Globals state. DefineAntibioticFields appends one data field per entry of Globals.s_labDrugs
 * after the fixed lab fields, and Make/Decode helpers compose and reverse the complete drug code
 * and name strings that identify each drug-guideline-method combination. Predicates classify drugs
 * by class, subclass, code or lab country, ReadQCRanges copies quality-control limits onto the
 * current drug array, and DisplayBreakpoints turns stored breakpoints into R/I/S text. The cached
 * country list and the guideline combo box fill are UI helpers, and ReadPredefinedExpertRules
 * loads the predefined rule sets, then disables the entries the user has switched off.
 */
#region

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using AMR_Engine;
using Microsoft.VisualBasic;
using TorroTec;
using static CALNEVIO.modAnalysisRoutines;
using static CALNEVIO.modDatabaseTools;
using Drug = TorroTec.Drug;
using FieldTypes = TorroTec.FieldTypes;

#endregion

namespace CALNEVIO
{
    internal static partial class modConfigurationRoutines
    {
        private const string ModuleName = nameof(modConfigurationRoutines);
        private const string BlankLine = "{Blank line}";

        private static string s_shortSpecTypeListSourceType;

        private static string s_standardSpecTypeListSourceType;

        /// <summary>
        /// Cached country list of (translated name, ISO3 code, order) tuples. It is rebuilt when
        /// the cache is empty or when DynamicTranslator.CountriesLanguage differs from the language
        /// it was built for. Callers therefore get translated names after a language change without
        /// clearing anything themselves.
        /// </summary>
        private static List<Tuple<string, string, int>> CountryList
        {
            get
            {
                if (s_internalCountryList.Count == 0 ||
                    (s_countryListLanguage ?? "") != (DynamicTranslator.CountriesLanguage ?? ""))
                {
                    // Record the language before rebuilding so the next read reuses this list
                    // until the translator language changes again.
                    s_countryListLanguage = DynamicTranslator.CountriesLanguage;

                    s_internalCountryList.Clear();
                    int nextOrderValue = 0;

                    foreach (DataRow dr in Globals.s_countryTable.Rows)
                    {
                        string countryCode = DatabaseHelper.NullSafeString(dr["ISO3_97"]);
                        // Rows without an ISO3 code are skipped and do not consume an order value,
                        // so order numbers run 1, 2, 3 without gaps in country-table row order.
                        if (!string.IsNullOrEmpty(countryCode))
                        {
                            nextOrderValue++;
                            Tuple<string, string, int> countryListItem = new(
                                DynamicTranslator.Country(DatabaseHelper.NullSafeString(dr["COUNTRY"])),
                                countryCode, nextOrderValue);
                            s_internalCountryList.Add(countryListItem);
                        }
                    }
                }

                return s_internalCountryList;
            }
        }

        /// <summary>
        /// Builds a readable description of an alignment and a font, e.g. LeftAlign with a font
        /// named Arial, size 10, bold and italic, and ifParentheses true gives " (Left, Arial, 10,
        /// Bold-Italics)". With no font name only the alignment word is used.
        /// </summary>
        private static string DefineFontDescriptionText(ref TorroTec.FontInfo theFont, ref int theTextAlignment,
            ref bool ifParentheses)
        {
            string strFontDescription;

            switch (theTextAlignment)
            {
                case (int)modCommonRoutines.TextAlignEnum.LeftAlign:
                    strFontDescription = "Left";
                    break;
                case (int)modCommonRoutines.TextAlignEnum.RightAlign:
                    strFontDescription = "Right";
                    break;
                case (int)modCommonRoutines.TextAlignEnum.Centered:
                    strFontDescription = "Center";
                    break;
                default:
                    strFontDescription = string.Empty;
                    break;
            }

            string additionalFontDescriptionText;
            if (!string.IsNullOrEmpty(theFont.TheFontName))
            {
                additionalFontDescriptionText = theFont.TheFontName + ", ";
                additionalFontDescriptionText += theFont.TheFontSize.ToString();

                // Style words are each followed by a dash, and the trailing dash is removed below,
                // so bold plus underline gives "Bold-Underline".
                string fontStyleText = string.Empty;

                if (theFont.TheFontBold)
                {
                    fontStyleText += "Bold" + "-";
                }

                if (theFont.TheFontItalic)
                {
                    fontStyleText += "Italics" + "-";
                }

                if (theFont.TheFontUnderline)
                {
                    fontStyleText += "Underline" + "-";
                }

                if (Strings.Len(fontStyleText) > 0)
                {
                    fontStyleText = Strings.Left(fontStyleText, Strings.Len(fontStyleText) - 1);
                    additionalFontDescriptionText = additionalFontDescriptionText + ", " + fontStyleText;
                }

                // Besides building text, this writes the current language character set into the
                // caller's font because the font is passed by ref.
                theFont.TheFontCharSet = Globals.s_languageCharacterSet;
            }
            else
            {
                additionalFontDescriptionText = string.Empty;
            }

            if (!string.IsNullOrEmpty(additionalFontDescriptionText))
            {
                strFontDescription = strFontDescription + ", " + additionalFontDescriptionText;
            }

            if (ifParentheses)
            {
                strFontDescription = " (" + strFontDescription + ")";
            }

            return strFontDescription;
        }

        public static string AdjustLanguageName(ref string TheLanguage)
        {
            TheLanguage.NullSafeUpperInvariant();

            return TheLanguage;
        }

        public static void DefineAntibioticFields()
        {
            // Resizes so that index s_numLabDataFieldsWithoutAbx + l exists for every drug index l
            // from 1 to UBound. Array.Resize keeps the existing non-antibiotic fields in their
            // slots. Example: 40 fixed fields and UBound 12 give a length of 53, whose last index
            // is 52 = 40 + 12.
            Array.Resize(ref Globals.s_labDataFields,
                Globals.s_numLabDataFieldsWithoutAbx + Information.UBound(Globals.s_labDrugs, 1) + 1);

            for (int l = 1, loopTo2 = Information.UBound(Globals.s_labDrugs, 1); l <= loopTo2; l++)
            {
                ref TorroTec.DataField labAbxField = ref Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx + l];

                // Field width depends on test method: 3 for disk zones, 6 for broth dilution and
                // Etest MICs. Any other method leaves dbLength as it was.
                switch (Globals.s_labDrugs[l].TestMethod)
                {
                    case Drug.TestCodes.DiskDiffusion:
                        labAbxField.dbLength = 3; // 3 chars for zones
                        break;

                    case Drug.TestCodes.BrothDilution:
                    case Drug.TestCodes.Etest:
                        labAbxField.dbLength = 6; // 6 chars for mics, long field
                        break;
                }

                labAbxField.dbName = Globals.s_labDrugs[l].DrugCodeComplete;
                labAbxField.Description = Globals.s_labDrugs[l].DrugNameComplete;
                labAbxField.dbType = FieldTypes.Antibiotic;
                labAbxField.Category = TorroTec.DataFieldSections.Microbiology;

                // Antibiotic fields have no code list, so every dictionary setting is cleared.
                labAbxField.CodeList.DictFieldNameCalnevioCode = string.Empty;
                labAbxField.CodeList.DictListType = string.Empty;
                labAbxField.CodeList.DictFileFormat = string.Empty;
                labAbxField.CodeList.DictFieldNameDescription = string.Empty;

                // Row 0 of the panel arrays holds the full drug list: -1 marks every drug as
                // present there, and it starts with no selective entry.
                Globals.s_drugPanels[0, l] = -1;
                Globals.s_drugPanelsSelective[0, l] = 0;
            }
        }

        public static void FillCountryLists(ComboBox cmbCountryName)
        {
            // Result of this ordering is discarded; the combo box is bound to the cached list in
            // its stored order.
            CountryList.OrderBy(t => t.Item3).Select(t => t.Item2).ToArray();

            cmbCountryName.DataSource = CountryList.ToArray();

            _ = new Tuple<string, string, int>(string.Empty, string.Empty, 0);
            // Binding shows Item1, the translated country name, and returns Item2, the ISO3 code,
            // as SelectedValue.
            cmbCountryName.DisplayMember = "Item1";
            cmbCountryName.ValueMember = "Item2";
        }

        /// <summary>
        /// Finds the lab drug whose DrugCodeComplete equals the given code and returns its display
        /// code, filling the code and both names through the ref parameters. If no drug matches,
        /// the input code is returned unchanged and the ref outputs keep whatever the caller passed
        /// in. Index 0 of s_labDrugs is never searched.
        /// </summary>
        public static string GetDrugCodeCompleteDisplayFromCalnevioCodeComplete(ref string TheDrugCodeComplete,
            ref string TheDrugCode, ref string TheDrugNameCompleteEnglish, ref string TheDrugNameComplete)
        {
            string drugCodeCompleteDisplay = TheDrugCodeComplete;
            bool drugNameFound = false;

            for (int l = 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); l <= loopTo; l++)
            {
                ref Drug localDrug = ref Globals.s_labDrugs[l];
                if ((TheDrugCodeComplete ?? "") == (localDrug.DrugCodeComplete ?? ""))
                {
                    drugCodeCompleteDisplay = localDrug.DrugCodeCompleteDisplay;
                    TheDrugCode = localDrug.DrugCode;
                    TheDrugNameComplete = localDrug.DrugNameComplete;
                    TheDrugNameCompleteEnglish = localDrug.DrugNameCompleteEnglish;
                    drugNameFound = true;
                }

                if (drugNameFound)
                {
                    break;
                }
            }

            return drugCodeCompleteDisplay;
        }

        /// <summary>
        /// Reports whether the positive sequence numbers of a panel row rise in drug-index order.
        /// Entries of zero or less are ignored. Example: values 1, 0, 3, 2 compare 1 then 3, and 2
        /// &lt; 3 returns false; values 2, 0, 2, 5 return true because equal values are allowed.
        /// </summary>
        public static bool IfPanelDefaultAntibioticSequence(ref int l_PanelNumber, ref int[,] TheDrugPanels)
        {
            int l_prevDrugSequence = 0;
            bool IfPanelDefaultAntibioticSequence = true;

            for (int l = 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); l <= loopTo; l++)
            {
                if (TheDrugPanels[l_PanelNumber, l] > 0)
                {
                    if (TheDrugPanels[l_PanelNumber, l] < l_prevDrugSequence)
                    {
                        IfPanelDefaultAntibioticSequence = false;
                        break;
                    }
                    else
                    {
                        l_prevDrugSequence = TheDrugPanels[l_PanelNumber, l];
                    }
                }
            }

            return IfPanelDefaultAntibioticSequence;
        }

        /// <summary>
        /// True when the class is one of the listed beta-lactam classes and the code is neither CPT
        /// nor BPR. Both arguments are trimmed and upper-cased before matching. Because Trim is
        /// called on them directly, neither argument may be null.
        /// </summary>
        public static bool IsMRSABetaLactam(string drugCode, string drugClass)
        {
            string[] betaLactamClasses = new[]
            {
                "PENICILLINS", "CEPHEMS", "CEPHEMS-ORAL", "MONOBACTAMS", "PENEMS", "BETA-LACTAM+INHIBITORS",
                "BETA-LACTAMASE INHIBITORS"
            };
            string[] antibioticsNotAllowed = new[] {"CPT", "BPR"};

            return betaLactamClasses.Contains(drugClass.Trim().NullSafeUpperInvariant()) &&
                   !antibioticsNotAllowed.Contains(drugCode.Trim().NullSafeUpperInvariant());
        }

        /// <summary>
        /// Answer depends on the laboratory's country code. For the listed countries any cephem,
        /// oral cephem, penicillin or monobactam counts unless its subclass is cephamycin,
        /// carbacephem or oxacephem. For every other country only the drug codes MOX, CID, MAN and
        /// CFP count. An unmatched class or code falls through to false.
        /// </summary>
        public static bool IsEsblAntibiotic(string TheClass, string TheSubClass, string TheDrug)
        {
            switch (Globals.Laboratory.CountryCode ?? "")
            {
                case "ARG":
                case "BOL":
                case "CHL":
                case "COL":
                case "BRA":
                case "CRI":
                case "CUB":
                case "DOM":
                case "GTM":
                case "ECU":
                case "SLV":
                case "HND":
                case "MEX":
                case "NIC":
                case "PAN":
                case "VEN":
                case "PRY":
                case "URY":
                case "PER":
                    switch (TheClass.NullSafeUpperInvariant() ?? "")
                    {
                        case "CEPHEMS":
                        case "CEPHEMS-ORAL":
                        case "PENICILLINS":
                        case "MONOBACTAMS":
                            return ((TheSubClass.NullSafeUpperInvariant() ?? "") != "CEPHAMYCIN") &
                                   ((TheSubClass.NullSafeUpperInvariant() ?? "") != "CARBACEPHEM") &
                                   ((TheSubClass.NullSafeUpperInvariant() ?? "") != "OXACEPHEM");
                    }

                    break;

                default:
                    switch (TheDrug.NullSafeUpperInvariant() ?? "")
                    {
                        case "MOX":
                        case "CID":
                        case "MAN":
                        case "CFP":
                            return true;
                    }

                    break;
            }

            return false;
        }

        /// <summary>
        /// Fixed list of drug codes, matched case-insensitively; anything else, including an empty
        /// code, returns false.
        /// </summary>
        public static bool IsBlnarAntibiotic(string TheDrug)
        {
            switch (TheDrug.NullSafeUpperInvariant() ?? "")
            {
                case "AMC":
                case "SAM":
                case "CAT":
                case "CEC":
                case "CID":
                case "CPR":
                case "CXM":
                case "CXA":
                case "TZP":
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Matches macrolide, lincosamide and streptogramin classes case-insensitively.
        /// </summary>
        public static bool IsMLSAntibiotic(string TheClass)
        {
            switch (TheClass.NullSafeUpperInvariant() ?? "")
            {
                case "MACROLIDES":
                case "LINCOSAMIDES":
                case "STREPTOGRAMINS":
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Configuration file name combines both codes, e.g. country "XYZ" and lab "01" give
        /// "LABXYZ.01".
        /// </summary>
        public static string MakeConfigFileName(string TheCountryCode, string TheLaboratoryCode)
        {
            return $"LAB{TheCountryCode}.{TheLaboratoryCode}";
        }

        public static void ReadPredefinedExpertRules()
        {
            // Starts over with a one-element array so slot 0 stays unused and ReadExpertRules adds
            // the rules from index 1 on. Calling this again does not duplicate rules.
            Globals.s_expertRulesPreDefined = new ExpertRule[1];

            for (int l = 1, loopTo = Information.UBound(Globals.Laboratory.PredefinedExpertRuleSets, 1); l <= loopTo; l++)
            {
                string locDataFileFormat = DataFileFormats.Access;
                string lsExpertRulesSource = "PRE-DEFINED ALERTS";
                // Only the first predefined rule set is read as self-describing; the others are
                // not.
                bool ifSelfDescribingFile = l == 1;

                string locExpertRulesFilePath = string.Empty;
                string locExpertRulesFile = string.Empty;

                // Blank path and file names are passed, so ReadExpertRules locates each set
                // through the rule-set entry itself.
                modAnalysisRoutines.ExpertRules.ReadExpertRules(ref locExpertRulesFilePath, ref locExpertRulesFile,
                    ref locDataFileFormat, ref lsExpertRulesSource, ref Globals.s_expertRulesPreDefined,
                    ref Globals.Laboratory.PredefinedExpertRuleSets[l], ref ifSelfDescribingFile);
            }

            // Disabled rules are stored as parallel arrays of source and short description, so the
            // description array must have at least as many entries as the source array. A rule is
            // disabled only when both values match case-insensitively, and only the first match is
            // disabled for each entry.
            for (int l = 1, loopTo1 = Information.UBound(Globals.s_disabledPredefinedExpertRulesSource, 1); l <= loopTo1; l++)
            {
                bool ifRuleFound = false;

                for (int m = 1, loopTo2 = Information.UBound(Globals.s_expertRulesPreDefined, 1); m <= loopTo2; m++)
                {
                    // Taken by ref so that setting RuleEnabled changes the element in the global
                    // array rather than a copy.
                    ref ExpertRule expertRule = ref Globals.s_expertRulesPreDefined[m];
                    if ((expertRule.RuleSource.NullSafeUpperInvariant() ?? "") ==
                        (Globals.s_disabledPredefinedExpertRulesSource[l].NullSafeUpperInvariant() ?? ""))
                    {
                        if ((expertRule.RuleDescriptionShort.NullSafeUpperInvariant() ?? "") ==
                            (Globals.s_disabledPredefinedExpertRulesDescriptionShort[l].NullSafeUpperInvariant() ?? ""))
                        {
                            expertRule.RuleEnabled = false;
                            ifRuleFound = true;
                        }
                    }

                    if (ifRuleFound)
                    {
                        break;
                    }
                }
            }

            // Rebuilds the combined rule set last so that it reflects the newly read rules and the
            // disabled flags.
            ResetExpertRulesCombined();
        }

        public static void SetCountryCodeDisplay(string TheCountryCode, ComboBox cmbCountryName)
        {
            // ROM is translated to ROU before the lookup because the list stores ISO3 codes.
            if ((TheCountryCode ?? "") == "ROM")
                TheCountryCode = "ROU";

            // Looks the code up among the cached tuples; if it is not found, the selection is
            // cleared with index -1 rather than left on an earlier country.
            Tuple<string, string, int> thisCountry = CountryList.FirstOrDefault(v => (v.Item2 ?? "") == (TheCountryCode ?? ""));
            if (thisCountry != null)
            {
                cmbCountryName.SelectedItem = thisCountry;
            }
            else
            {
                cmbCountryName.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Linear search from index 1 by dbName. It returns the first matching index, or 0 when
        /// nothing matches, so callers can treat 0 as not found because slot 0 is never searched.
        /// </summary>
        public static int GetFieldNumberFromFieldName(ref TorroTec.DataField[] TheFields, string TheFieldName)
        {
            int GetFieldNumberFromFieldName = 0;

            for (int fieldCounter = 1, loopTo = TheFields.Count() - 1; fieldCounter <= loopTo; fieldCounter++)
            {
                if ((TheFields[fieldCounter].dbName ?? "") == (TheFieldName ?? ""))
                {
                    GetFieldNumberFromFieldName = fieldCounter;
                    break;
                }
            }

            return GetFieldNumberFromFieldName;
        }

        public static bool AskReviewConfiguration()
        {
            // Yes/No prompt that shows the saved configuration path, built by joining the folder
            // path and the file name directly. It returns true only when Yes is chosen.
            bool AskReviewConfiguration = Interaction.MsgBox(
                TorroTec.TorroTec_Resources.Resources.TheLaboratoryInformationHasBeenSavedInTheFile + ":  " + Globals.s_applicationConfigPath +
                Globals.Laboratory.ConfigurationFile + "\r\n\r\n" +
                TorroTec.TorroTec_Resources.Resources.ReviewTheLaboratoryConfigurationToEnsureThatTheAntibioticAndLocationInformationIsCorrect +
                "\r\n\r\n" +
                TorroTec.TorroTec_Resources.Resources.DoYouWantToReviewTheLaboratoryConfigurationNow,
                MsgBoxStyle.YesNo) == MsgBoxResult.Yes;

            return AskReviewConfiguration;
        }

        /// <summary>
        /// Adds one entry per breakpoint reference, appending the translated country where one is
        /// known. ECV references are left out. The selection starts on the guideline of the first
        /// lab drug, or CLSI when there are no drugs, and falls back to item 0 if no listed
        /// guideline matches.
        /// </summary>
        public static void FillAntibioticGuidelines(ref ComboBox TheComboBox)
        {
            string locCountry = string.Empty;
            string locGuideline = "CLSI"; // CLSI as default
            int defaultQcIndex = 0;

            // Length above 1 means at least one drug beyond the unused slot 0.
            if (Globals.s_labDrugs.Length > 1)
            {
                // use first in defined drug panel
                locGuideline = Globals.s_labDrugs[1].DrugGuideline;
            }

            for (int t = 1, loopTo = Information.UBound(Globals.s_breakpointReferences, 1); t <= loopTo; t++)
            {
                bool dontAddToList = false;

                switch (Globals.s_breakpointReferences[t].GuidelinesCode ?? "")
                {
                    case "CLSI":
                        locCountry = "United States";
                        break;

                    case "EUCAST":
                        locCountry = "Europe";
                        break;

                    case "ECV":
                        dontAddToList = true;
                        break;

                    case "NEO":
                        locCountry = "Denmark";
                        break;

                    case "DIN":
                        locCountry = "Germany";
                        break;

                    case "SFM":
                        locCountry = "France";
                        break;

                    case "AFA":
                        locCountry = "Norway";
                        break;

                    case "SRGA":
                        locCountry = "Sweden";
                        break;

                    case "BSAC":
                        locCountry = "United Kingdom";
                        break;

                    case "OTHER":
                        locCountry = string.Empty;
                        break;
                }

                if (!dontAddToList)
                {
                    if (!string.IsNullOrEmpty(locCountry))
                    {
                        TheComboBox.Items.Add(Globals.s_breakpointReferences[t].GuidelinesName + " (" +
                                              DynamicTranslator.Country(locCountry) + ")");
                    }
                    else
                    {
                        TheComboBox.Items.Add(Globals.s_breakpointReferences[t].GuidelinesName);
                    }

                    if ((locGuideline ?? "") == (Globals.s_breakpointReferences[t].GuidelinesCode ?? ""))
                    {
                        // guideline code defined in drug panel is the same - set index to this row
                        defaultQcIndex = TheComboBox.Items.Count - 1;
                    }
                }
            }

            TheComboBox.SelectedIndex = defaultQcIndex;
        }

        /// <summary>
        /// Sets DiskFlag and MicFlag from the test methods of the lab drugs by mapping each method
        /// through s_mic to a disk or MIC category. The loop stops as soon as both categories are
        /// seen, and DiskMicFlag is true only in that case. With no drugs all three flags stay
        /// false.
        /// </summary>
        public static void GetTestMethods(ref bool DiskFlag, ref bool MicFlag, ref bool DiskMicFlag)
        {
            DiskFlag = false;
            MicFlag = false;
            DiskMicFlag = false;

            for (int j = 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); j <= loopTo; j++)
            {
                switch (Globals.s_mic[(int)Globals.s_labDrugs[j].TestMethod])
                {
                    case (int)Drug.TestCodes.Disk:
                        DiskFlag = true;
                        break;

                    case (int)Drug.TestCodes.MIC:
                        MicFlag = true;
                        break;
                }

                if (DiskFlag && MicFlag)
                {
                    DiskMicFlag = true;
                    break;
                }
            }
        }

        /// <summary>
        /// Complete drug code is drug code, underscore, a one-letter guideline code, the first
        /// letter of the test method's short text and, for disk diffusion only, a short potency.
        /// Example: "AMP", "EUCAST", disk, "10" gives AMP_E, then the disk method letter, then 10.
        /// With IfAbxFieldName set, the result is passed through ValidateDBaseFieldName so it can
        /// serve as a column name.
        /// </summary>
        public static string MakeDrugCodeComplete(string locDrugCode, string locDrugGuideline,
            Drug.TestCodes locTestMethod, string locPotency, bool IfAbxFieldName)
        {
            string MakeDrugCodeComplete;

            string locShortPotency;

            if (locTestMethod == Drug.TestCodes.DiskDiffusion)
            {
                locShortPotency = MakeShortPotency(ref locPotency);
            }
            else
            {
                locShortPotency = string.Empty;
            }

            string locGuideline;

            switch (locDrugGuideline.NullSafeUpperInvariant() ?? "")
            {
                case "CLSI":
                    locGuideline = "N";
                    break;

                case "EUCAST":
                    locGuideline = "E";
                    break;

                case "SFM":
                    locGuideline = "F";
                    break;

                case "SRGA":
                    locGuideline = "S";
                    break;

                case "DIN":
                    locGuideline = "D";
                    break;

                case "NEO":
                    locGuideline = "T";
                    break;

                case "BSAC":
                    locGuideline = "B";
                    break;

                case "AFA":
                    locGuideline = "A";
                    break;

                case "OTHER":
                    locGuideline = "O";
                    break;

                // Any guideline not listed, including null or empty, is coded N, the same letter
                // as CLSI.
                default:
                    locGuideline = "N";
                    break;
            }

            string CalnevioDrugCode;

            CalnevioDrugCode = locDrugCode + "_" + locGuideline +
                             Strings.Left(Globals.s_testMethodTextShort[(int)locTestMethod], 1) + locShortPotency;

            if (IfAbxFieldName)
            {
                MakeDrugCodeComplete = ValidateDBaseFieldName(CalnevioDrugCode);
            }
            else
            {
                MakeDrugCodeComplete = CalnevioDrugCode;
            }

            return MakeDrugCodeComplete;
        }

        /// <summary>
        /// Reverses a complete drug code by looking it up among the lab drugs from index 1. The
        /// first match supplies code, English name, guideline, test method and potency. When
        /// nothing matches, the strings are emptied and testMethod is set to -1, which callers can
        /// test for.
        /// </summary>
        public static void DecodeDrugCodeComplete(string drugCodeComplete, ref string drugCode,
            ref string drugNameEnglish, ref string guideline, ref Drug.TestCodes testMethod, ref string potency)
        {
            bool found = Globals.s_labDrugs.Skip(1).Count(d => (d.DrugCodeComplete ?? "") == (drugCodeComplete ?? "")) > 0;
            if (found)
            {
                Drug drug = Globals.s_labDrugs.Skip(1).First(d => (d.DrugCodeComplete ?? "") == (drugCodeComplete ?? ""));
                drugCode = DatabaseHelper.NullSafeString(drug.DrugCode);
                drugNameEnglish = DatabaseHelper.NullSafeString(drug.DrugNameEnglish);
                guideline = DatabaseHelper.NullSafeString(drug.DrugGuideline);
                testMethod = drug.TestMethod;
                potency = DatabaseHelper.NullSafeString(drug.DiskPotency);
            }
            else
            {
                drugCode = string.Empty;
                drugNameEnglish = string.Empty;
                guideline = string.Empty;
                testMethod = (Drug.TestCodes)(-1);
                potency = string.Empty;
            }
        }

        /// <summary>
        /// Shortens a disk potency for use in drug codes. Underscores become decimal points before
        /// Conversion.Val reads the number, so "1_5" is read as 1.5. A value of 1000 or more keeps
        /// only its first digit plus "mg" (5000 gives "5mg"), zero or unreadable text gives an
        /// empty string, and anything else keeps at most its first three characters, e.g. 30 gives
        /// "30".
        /// </summary>
        private static string MakeShortPotency(ref string thePotency)
        {
            string locPotency = Strings.Replace(thePotency, "_", ".");

            string MakeShortPotency;
            double locPotencyNum = Conversion.Val(locPotency);

            if (locPotencyNum >= 1000d)
            {
                MakeShortPotency = Strings.Left(locPotencyNum.ToInvariant("").Trim(), 1) + "mg";
            }
            else if (locPotencyNum == 0d)
            {
                MakeShortPotency = string.Empty;
            }
            else
            {
                MakeShortPotency = Strings.Left(locPotencyNum.ToInvariant("").Trim(), 3);
            }

            return MakeShortPotency;
        }

        /// <summary>
        /// Complete drug name is name, guideline and test-method short text joined by underscores,
        /// with the potency appended only for disk diffusion. Non-disk names go through
        /// StripParenth first. Test methods other than disk, broth dilution and Etest produce an
        /// empty string.
        /// </summary>
        public static string MakeDrugNameComplete(ref string locDrugName, ref string locDrugGuideline,
            ref Drug.TestCodes locTestMethod, ref string locPotency)
        {
            string MakeDrugNameComplete = locDrugName;

            if (locTestMethod != Drug.TestCodes.DiskDiffusion)
            {
                MakeDrugNameComplete = StripParenth(ref MakeDrugNameComplete);
            }

            string drugNameComplete = string.Empty;

            switch (locTestMethod)
            {
                case Drug.TestCodes.DiskDiffusion:
                    drugNameComplete = MakeDrugNameComplete + "_" + locDrugGuideline + "_" +
                                       Globals.s_testMethodTextShort[(int)locTestMethod] + "_" + locPotency;
                    break;

                case Drug.TestCodes.BrothDilution:
                case Drug.TestCodes.Etest:
                    drugNameComplete = MakeDrugNameComplete + "_" + locDrugGuideline + "_" +
                                       Globals.s_testMethodTextShort[(int)locTestMethod];
                    break;
            }

            return drugNameComplete;
        }

        /// <summary>
        /// Loads QC ranges for one strain and the active breakpoint year into TheCurrentDrug,
        /// pairing entries by index with TheDrug. The year comes from the AMR_Engine guideline year
        /// when dynamic breakpoints are on, otherwise from the engine's built-in table year. If no
        /// range matches, the existing QC limits are left untouched.
        /// </summary>
        public static void ReadQCRanges(string TheQcStrain, ref string TheQCOrganismCode, ref Drug[] TheDrug,
            ref CurrentDrug[] TheCurrentDrug)
        {
            int breakpointYear;
            if (Globals.Laboratory.UseDynamicBreakpoints)
            {
                breakpointYear = Convert.ToInt32(Globals.Laboratory.AMR_EngineConfig.GuidelineYear);
            }
            else
            {
                breakpointYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
            }

            IEnumerable<QualityControlRange> qcRanges = QualityControlRange.QualityControlRanges.Where(qc =>
                qc.YEAR == breakpointYear &&
                (qc.STRAIN ?? "") == (Convert.ToString(TheQcStrain).NullSafeLowerInvariant() ?? ""));

            if (qcRanges.Count() > 0)
            {
                // Every drug's limits are zeroed first, so drugs without a range for this strain
                // end at 0 instead of keeping limits from an earlier strain.
                for (int drugCounter = 1, loopTo1 = Information.UBound(TheCurrentDrug, 1); drugCounter <= loopTo1; drugCounter++)
                {
                    ref CurrentDrug currentDrug = ref TheCurrentDrug[drugCounter];
                    currentDrug.LowQCBreakpoint = 0f;
                    currentDrug.HighQCBreakpoint = 0f;
                }

                foreach (QualityControlRange qc in qcRanges)
                {
                    // Overwritten for each range, so the organism code of the last matching range
                    // is the one returned.
                    TheQCOrganismCode = DatabaseHelper.NullSafeString(qc.CALNEVIO_ORG_CODE);
                    string drugCode = DatabaseHelper.NullSafeString(qc.ABX_TEST);
                    // Negative or missing limits are raised to zero before use.
                    decimal minimum = Math.Max(0m, DatabaseHelper.NullSafeDecimal(qc.MINIMUM));
                    decimal maximum = Math.Max(0m, DatabaseHelper.NullSafeDecimal(qc.MAXIMUM));

                    for (int drugCounter = 1, loopTo2 = Information.UBound(TheCurrentDrug, 1);
                        drugCounter <= loopTo2;
                        drugCounter++)
                    {
                        string testCodeComplete = TheDrug[drugCounter].DrugCodeComplete;
                        // A sixth character of E is changed to M before comparison, so this drug's
                        // code is matched against QC entries stored with M there. For a
                        // three-letter drug code, position 6 is the test-method letter written by
                        // MakeDrugCodeComplete.
                        if (Strings.Mid(testCodeComplete, 6, 1) == "E")
                        {
                            Microsoft.VisualBasic.CompilerServices.StringType.MidStmtStr(ref testCodeComplete, 6, 1, "M");
                        }

                        if ((drugCode ?? "") == (testCodeComplete ?? ""))
                        {
                            float minNumeric = Convert.ToSingle(minimum);
                            float maxNumeric = Convert.ToSingle(maximum);

                            if (minNumeric >= 0)
                            {
                                TheCurrentDrug[drugCounter].LowQCBreakpoint = minNumeric;
                                TheCurrentDrug[drugCounter].HighQCBreakpoint = maxNumeric;
                            }

                            // A disk drug stops the search after its first match, while other
                            // methods keep scanning so several drugs with the same code all
                            // receive the range.
                            if (TheDrug[drugCounter].TestMethod == Drug.TestCodes.DiskDiffusion)
                            {
                                break;
                            }
                        }
                    }
                }
            }
        }

        public static void DisplayBreakpoints(Drug.TestCodes ZoneMicFlag, ref float LowBreakPoint,
            ref float HighBreakPoint, ref string RText, ref string IText, ref string SText)
        {
            if (ZoneMicFlag == Drug.TestCodes.DiskDiffusion)
            {
                // R is shown only when the value is at least 6 and S only when high is at least 5,
                // so small or zero values yield empty text rather than meaningless numbers.
                if (LowBreakPoint - 1 >= 6f)
                {
                    RText = (LowBreakPoint - 1).ToString();
                }
                else
                {
                    RText = string.Empty;
                }

                if (HighBreakPoint >= 5f)
                {
                    SText = (HighBreakPoint + 1).ToString();
                }
                else
                {
                    SText = string.Empty;
                }

                if (LowBreakPoint == 0f)
                {
                    IText = string.Empty;
                }
                else if (LowBreakPoint < HighBreakPoint)
                {
                    IText = LowBreakPoint + "-" + HighBreakPoint;
                }
                else if (LowBreakPoint == HighBreakPoint)
                {
                    if (LowBreakPoint >= 6f)
                        IText = LowBreakPoint.ToString();
                    else
                        IText = string.Empty;
                }
                else if (LowBreakPoint > HighBreakPoint)
                {
                    IText = "";
                }
            }
            else
            {
                if (LowBreakPoint > 0f)
                {
                    SText = LowBreakPoint.ToString();
                }
                else
                {
                    SText = string.Empty;
                }

                if (HighBreakPoint > 0f)
                {
                    RText = HighBreakPoint.ToString();
                }
                else
                {
                    RText = string.Empty;
                }
            }
        }
    }
}
