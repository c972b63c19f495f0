/*
 * Fills in the caller's antimicrobial tests from the shared antibiotics table. GetDrugInformation
 * first copies every table row into a 1-based lookup array. It then walks the caller's 1-based
 * drug array and matches each test by code, writing reference fields straight into the array
 * elements. Codes made of "X" plus a number skip the lookup and take a negative number from the
 * code itself. Unmatched codes are collected into one warning, and every drug's complete code and
 * name strings are rebuilt at the end. MakeFullAntibioticName is a standalone formatter that only
 * joins its three inputs.
 */
using AMRIE.Library;
using System;
using System.Linq;
using System.Data;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using static TorroTec.TorroTec_Resources.Resources;
using Information = Microsoft.VisualBasic.Information;

namespace CALNEVIO
{
    static partial class modConfigurationRoutines
    {
        /// <summary>
        /// Requires Globals.s_antibioticsTable to be loaded and TheDrugs to hold the tests from
        /// index 1 up; index 0 is never read. Elements are updated in place, and a warning box may
        /// be shown.
        /// </summary>
        public static void GetDrugInformation(ref Drug[] TheDrugs)
            
                {
            int locIndex = 0;
            bool locFound = default;
            string locMessage = string.Empty;
            string locAntibioticName = null;
            int locDrug = 0;
            int locDisk = 0;
            int locWhoPosition = 0;
            bool locDiffFound = default;
            bool locExactFound = default;
            // The lookup array is one longer than the row count, so positions 1..count line up
            // with table rows 0..count-1; index 0 stays unused.
            int locMaxAntibiotics = Globals.s_antibioticsTable.Rows.Count;
            bool locNumber = default;
            string locTestCode = null;
            Drug[] locSortedAntibioticDrugs = new Drug[locMaxAntibiotics + 1];
            
            // Go through list to open files and make arrays
            foreach (DataRow row in Globals.s_antibioticsTable.Rows)
            {
                // Incremented before use so the first table row lands at index 1, matching the
                // 1-based scan below.
                locIndex += 1;
                // A ref local, so the assignments below write into the array element itself rather
                // than into a copy.
                ref Drug argDrug2 = ref locSortedAntibioticDrugs[locIndex];
                argDrug2.Initialize();
                argDrug2.OldNcclsNumber = Convert.ToInt32(Conversion.Val(DatabaseHelper.NullSafeString(row["ABX_NUMBER"])));
                argDrug2.DrugCode = DatabaseHelper.NullSafeString(row["CALNEVIO_ABX_CODE"]);
                argDrug2.DiskPotency = DatabaseHelper.NullSafeString(row["POTENCY"]);
                argDrug2.DrugClass = (DatabaseHelper.NullSafeString(DatabaseHelper.NullSafeString((row["CLASS"]))));
                argDrug2.DrugSubClass = DatabaseHelper.NullSafeString(row["SUBCLASS"]);
                argDrug2.DrugWhoAware = DatabaseHelper.NullSafeString(row[CommonFields.RIS.WHO_AWaRe]);
                argDrug2.DrugProfileClass = DatabaseHelper.NullSafeString(row[CommonFields.ResistanceProfiles.ResistanceClasses]);
                argDrug2.Human = DatabaseHelper.NullSafeBool(row["HUMAN"]);
                argDrug2.Veterinary = DatabaseHelper.NullSafeBool(row["VETERINARY"]);
                argDrug2.AnimalGrowthPromoter = DatabaseHelper.NullSafeBool(row["ANIMAL_GP"]);
                argDrug2.CLSIOrder = DatabaseHelper.NullSafeString(row["CLSI_ORDER"]);
                argDrug2.LoincComponent = DatabaseHelper.NullSafeString(row["LOINCCOMP"]);
                argDrug2.LoincGeneral = DatabaseHelper.NullSafeString(row["LOINCGEN"]);
                argDrug2.LoincDisk = DatabaseHelper.NullSafeString(row["LOINCDISK"]);
                argDrug2.LoincMIC = DatabaseHelper.NullSafeString(row["LOINCMIC"]);
                argDrug2.LoincEtest = DatabaseHelper.NullSafeString(row["LOINCETEST"]);
                // A null setting is treated as empty. A value that matches no case leaves
                // DrugCodeDisplay as Initialize left it, and the fallback during matching then
                // uses the drug's own code.
                switch (Globals.s_antibioticCodes ?? "")
                {
                    case "CALNEVIO":
                        {
                            argDrug2.DrugCodeDisplay = DatabaseHelper.NullSafeString(row["CALNEVIO_ABX_CODE"]);
                            break;
                        }

                    case "WHO":
                        {
                            argDrug2.DrugCodeDisplay = DatabaseHelper.NullSafeString(row["WHO_CODE"]);
                            break;
                        }

                    case "DIN":
                        {
                            argDrug2.DrugCodeDisplay = DatabaseHelper.NullSafeString(row["DIN_CODE"]);
                            break;
                        }

                    case "JSC":
                        {
                            argDrug2.DrugCodeDisplay = DatabaseHelper.NullSafeString(row["JAC_CODE"]);
                            break;
                        }

                    case "USER":
                        {
                            argDrug2.DrugCodeDisplay = DatabaseHelper.NullSafeString(row["USER_CODE"]);
                            break;
                        }
                }
            }

            locMessage = string.Empty;
            
            // Go through drug array to find matches
            for (locDrug = 1; locDrug <= Information.UBound(TheDrugs, 1); locDrug++)
            {
                // Same ref pattern: every change below, including the ref arguments passed on,
                // lands in the caller's array.
                ref Drug argDrug1 = ref TheDrugs[locDrug];
                // These flags and the running minimum are reset for each drug so that results from
                // the previous drug do not carry over.
                locFound = false;
                locDiffFound = false;
                locExactFound = false;
                locDisk = 0;
                // Several table entries can share one code, for example with different potencies.
                // A code match therefore stops the scan only when it counts as exact; otherwise
                // later entries with the same code are still examined.
                for (locWhoPosition = 1; locWhoPosition <= locMaxAntibiotics; locWhoPosition++)
                {
                    // Parsed as "not starting with X" OR (last character and the rest after X both
                    // read as 0). "AMP" and "XYZ" go to the lookup; "X12", "X10" and "X_3" are
                    // profile codes handled in the else branch.
                    if (Strings.Left(argDrug1.DrugCode, 1) != "X" || Conversion.Val(Strings.Right(argDrug1.DrugCode, 1)) == 0d && Conversion.Val(Strings.Mid(argDrug1.DrugCode, 2)) == 0d)
                    {
                        // A null code on either side compares as an empty string.
                        if ((argDrug1.DrugCode ?? "") == (locSortedAntibioticDrugs[locWhoPosition].DrugCode ?? ""))
                        {
                            locFound = true;
                            argDrug1.WhoListPosition = locWhoPosition;
                            argDrug1.OldNcclsNumber = locSortedAntibioticDrugs[locWhoPosition].OldNcclsNumber;
                            argDrug1.DrugCodeCalnevio4 = locSortedAntibioticDrugs[locWhoPosition].DrugCodeCalnevio4;
                            argDrug1.DrugCodeDisplay = locSortedAntibioticDrugs[locWhoPosition].DrugCodeDisplay;
                            // With no display code for this entry, the internal code is shown
                            // instead.
                            if (string.IsNullOrEmpty(locSortedAntibioticDrugs[locWhoPosition].DrugCodeDisplay))
                            {
                                argDrug1.DrugCodeDisplay = argDrug1.DrugCode;
                            }

                            argDrug1.DrugClass = DatabaseHelper.NullSafeString(locSortedAntibioticDrugs[locWhoPosition].DrugClass);
                            argDrug1.DrugSubClass = locSortedAntibioticDrugs[locWhoPosition].DrugSubClass;
                            argDrug1.DrugWhoAware = locSortedAntibioticDrugs[locWhoPosition].DrugWhoAware;
                            argDrug1.DrugProfileClass = locSortedAntibioticDrugs[locWhoPosition].DrugProfileClass;
                            argDrug1.Human = locSortedAntibioticDrugs[locWhoPosition].Human;
                            argDrug1.Veterinary = locSortedAntibioticDrugs[locWhoPosition].Veterinary;
                            argDrug1.AnimalGrowthPromoter = locSortedAntibioticDrugs[locWhoPosition].AnimalGrowthPromoter;
                            argDrug1.WhoImportance = locSortedAntibioticDrugs[locWhoPosition].WhoImportance;
                            argDrug1.CLSIOrder = locSortedAntibioticDrugs[locWhoPosition].CLSIOrder;
                            argDrug1.LoincComponent = locSortedAntibioticDrugs[locWhoPosition].LoincComponent;
                            argDrug1.LoincGeneral = locSortedAntibioticDrugs[locWhoPosition].LoincGeneral;
                            argDrug1.LoincDisk = locSortedAntibioticDrugs[locWhoPosition].LoincDisk;
                            argDrug1.LoincMIC = locSortedAntibioticDrugs[locWhoPosition].LoincMIC;
                            argDrug1.LoincEtest = locSortedAntibioticDrugs[locWhoPosition].LoincEtest;

                            // The name comes only from the first matching entry. Rows[position -
                            // 1] undoes the one-slot offset of the lookup array.
                            if (locDiffFound == false)
                            {
                                locAntibioticName = DatabaseHelper.NullSafeString(Globals.s_antibioticsTable.Rows[locWhoPosition - 1]["ANTIBIOTIC"]);
                                TheDrugs[locDrug].DrugNameEnglish = StripParenth(ref locAntibioticName);
                                TheDrugs[locDrug].DrugName = DynamicTranslator.Antibiotic(TheDrugs[locDrug].DrugNameEnglish);
                            }

                            // Despite its name, this flag only marks an exact match that ends the
                            // scan of table entries.
                            bool argIgnoreEtest = false;
                            switch (argDrug1.TestMethod)
                            {
                                case Drug.TestCodes.Disk:
                                    {
                                        // Potencies match if they are equal ignoring case, or if
                                        // their short forms become the same field name once
                                        // prefixed with "XXX_".
                                        if ((TorroTec.String_Ext.NullSafeUpperInvariant(argDrug1.DiskPotency) ?? "") == (TorroTec.String_Ext.NullSafeUpperInvariant(locSortedAntibioticDrugs[locWhoPosition].DiskPotency) ?? "") || (modDatabaseTools.ValidateDBaseFieldName("XXX_" + MakeShortPotency(ref argDrug1.DiskPotency)) ?? "") == (modDatabaseTools.ValidateDBaseFieldName("XXX_" + MakeShortPotency(ref locSortedAntibioticDrugs[locWhoPosition].DiskPotency)) ?? ""))
                                        {
                                            argDrug1.DiskPotency = locSortedAntibioticDrugs[locWhoPosition].DiskPotency;
                                            locExactFound = true;
                                            argIgnoreEtest = true;
                                        }

                                        break;
                                    }

                                case Drug.TestCodes.MIC:
                                case Drug.TestCodes.Etest:
                                    {
                                        // Looks for a digit among the first three characters of
                                        // DrugCodeCalnevio4, which was just copied from this table
                                        // entry. If there is none, the entry counts as exact.
                                        locNumber = false;
                                        for (int locCharIndex = 1; locCharIndex <= 3; locCharIndex++)
                                        {
                                            locTestCode = Strings.Mid(argDrug1.DrugCodeCalnevio4, locCharIndex, 1);
                                            if (Information.IsNumeric(locTestCode))
                                            {
                                                locNumber = true;
                                                break;
                                            }
                                        }

                                        if (locNumber == false)
                                        {
                                            locExactFound = true;
                                            argIgnoreEtest = true;
                                        }

                                        break;
                                    }
                            }

                            // Leaves the scan so the fields copied from this entry stay final.
                            if (argIgnoreEtest)
                            {
                                break;
                            }
                            // Keeps the smallest number among non-exact matches, with 0 meaning
                            // nothing is held yet. For entries numbered 12 and then 7, locDisk
                            // ends as 7.
                            if (locSortedAntibioticDrugs[locWhoPosition].OldNcclsNumber < locDisk || locDisk == 0)
                            {
                                locDisk = locSortedAntibioticDrugs[locWhoPosition].OldNcclsNumber;
                            }
                            locDiffFound = true;
                        }
                    }
                    else
                    {
                        // Profile code: the number is taken from the code itself
                        locFound = true;
                        // The number is read after "X_" or after "X" and stored negated. "X_3"
                        // gives -3 and "X12" gives -12.
                        if (Strings.Mid(argDrug1.DrugCode, 2, 1) == "_")
                        {
                            argDrug1.OldNcclsNumber = Convert.ToInt32(-Conversion.Val(Strings.Mid(argDrug1.DrugCode, 3)));
                        }
                        else
                        {
                            argDrug1.OldNcclsNumber = Convert.ToInt32(-Conversion.Val(Strings.Mid(argDrug1.DrugCode, 2)));
                        }

                        argDrug1.DrugCodeDisplay = argDrug1.DrugCode;
                        // Profile codes stop at the first table position. With an empty table this
                        // loop never runs, so locFound stays false and the code is reported as not
                        // found.
                        break;
                    }
                }

                // With same-code matches but none exact, the smallest number found wins. The other
                // copied fields keep the values of the last matching entry, while the name keeps
                // the first.
                if (locDiffFound && locExactFound == false)
                {
                    argDrug1.OldNcclsNumber = locDisk;
                }

                if (locFound == false)
                {
                    // Uses the DrugCodeComplete value held before it is rebuilt below, so an
                    // unknown agent is named after its previous complete code.
                    argDrug1.DrugNameEnglish = argDrug1.DrugCodeComplete;
                    argDrug1.DrugName = argDrug1.DrugCodeComplete;
                    // Builds a comma-separated list of unknown codes, such as "AB1, AB2", for one
                    // combined warning.
                    if (string.IsNullOrEmpty(locMessage))
                    {
                        locMessage = argDrug1.DrugCode;
                    }
                    else
                    {
                        locMessage = locMessage + ", " + argDrug1.DrugCode;
                    }
                }

                // Rebuilt for every drug, found or not, so the complete codes and names reflect
                // the potency and display code set above.
                bool argDisplay = true;
                argDrug1.DrugCodeComplete = MakeDrugCodeComplete(argDrug1.DrugCode, argDrug1.DrugGuideline, 
                    argDrug1.TestMethod, argDrug1.DiskPotency, argDisplay);
                bool argDisplay1 = false;
                argDrug1.DrugCodeCompleteDisplay = MakeDrugCodeComplete(argDrug1.DrugCodeDisplay, argDrug1.DrugGuideline, 
                    argDrug1.TestMethod, argDrug1.DiskPotency, argDisplay1);
                argDrug1.DrugNameCompleteEnglish = MakeDrugNameComplete(ref argDrug1.DrugNameEnglish, 
                    ref argDrug1.DrugGuideline, ref argDrug1.TestMethod, ref argDrug1.DiskPotency);
                argDrug1.DrugNameComplete = MakeDrugNameComplete(ref argDrug1.DrugName, ref argDrug1.DrugGuideline, 
                    ref argDrug1.TestMethod, ref argDrug1.DiskPotency);
            }

            if (!string.IsNullOrEmpty(locMessage))
            {
                // Caps the list at 100 characters. A list 130 characters long shows its first 100
                // followed by "...".
                if (Strings.Len(locMessage) > 100)
                {
                    locMessage = Strings.Left(locMessage, 100) + "...";
                }

                // In batch mode the list is built but never shown.
                if (Globals.s_batchMode == false)
                {
                    MessageBox.Show(TheFollowingAntibioticsWereNotFoundInTheCALNEVIOAntibioticList + ":\r\n\r\n" + locMessage + "\r\n\r\n" + ReviewTheLaboratoryConfiguration);
                }
            }
        }

        /// <summary>
        /// Joins name, guideline and potency: ("Ampicillin", "", "10") gives "Ampicillin (10)",
        /// ("Ampicillin", "G", "") gives "Ampicillin (G)", and ("Ampicillin", "G", "10") gives
        /// "Ampicillin (G-10)". None of the ref arguments is changed.
        /// </summary>
        public static string MakeFullAntibioticName(ref string locAntibiotic, ref string locGuidelines, ref string locPotency)
        {
            string MakeFullAntibioticNameRet = default;

            // A null guideline is treated as empty. A null or empty potency leaves out the potency
            // part.
            switch (locGuidelines ?? "")
            {
                case "":
                    {
                        if (string.IsNullOrEmpty(locPotency))
                        {
                            MakeFullAntibioticNameRet = locAntibiotic;
                        }
                        else
                        {
                            MakeFullAntibioticNameRet = locAntibiotic + " (" + locPotency + ")";
                        }

                        break;
                    }

                default:
                    {
                        if (string.IsNullOrEmpty(locPotency))
                        {
                            MakeFullAntibioticNameRet = locAntibiotic + " (" + locGuidelines + ")";
                        }
                        else
                        {
                            MakeFullAntibioticNameRet = locAntibiotic + " (" + locGuidelines + "-" + locPotency + ")";
                        }

                        break;
                    }
            }
            return MakeFullAntibioticNameRet;
        }

        /// <summary>
        /// Copies the panel flags of a [panel, drug] matrix into a larger one, row by row, over the
        /// panels and drugs that both hold. A null source leaves the target as it is.
        /// </summary>
        internal static void CopyPanelRows(int[,] source, int[,] target)
        {
            if (source == null)
            {
                return;
            }
            for (int r = 0, rows = Math.Min(source.GetLength(0), target.GetLength(0)); r < rows; r++)
            {
                Array.Copy(source, r * source.GetLength(1), target, r * target.GetLength(1), Math.Min(source.GetLength(1), target.GetLength(1)));
            }
        }
    }
}
