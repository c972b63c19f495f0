/*
 * Converts one drug's interpretation code into the three parts of a resistance profile entry: a
 * one-character marker, a code column and a profile class, all returned in a ProfileInfo.
 * Resistant and missing results are also added to the caller's counters through the ref
 * parameters. Intermediate codes count as resistant unless the ProfileIntWithSusc option groups
 * them with susceptible. Susceptible, missing and unknown codes fill the code column to the width
 * of the drug's display code, which keeps columns aligned.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        /// <summary> ********************************************************************************************************** </summary>
        /// <summary> Group of all of the functions that the ResistanceProfileForm uses                                          </summary>
        /// <summary> ********************************************************************************************************** </summary>
        internal partial class ResistanceProfileRoutines
        {

            /// <summary> ********************************************************************************************************** </summary>
            /// <summary> Gets the 1 or 2 character string for the current drug                                                      </summary>
            /// <param name="drugIndex">        Zero-based index into the drug list of the drug in question </param>
            /// <param name="interpretation">   String with the interpretation found for the current drug for the current organism spec </param>
            /// <param name="numResistant">     Counter for number of resistant isolates </param>
            /// <param name="numMissing">       Counter for number of missing antibiotic results </param>
            /// <returns>A new instance of the <see cref="ProfileInfo"/> class </returns>
            /// <summary> ********************************************************************************************************** </summary>
            public static ProfileInfo GetProfileString(int drugIndex, string interpretation, [Optional, DefaultParameterValue(0)] ref int numResistant, [Optional, DefaultParameterValue(0)] ref int numMissing)
            {
                // The profile class stays empty unless the drug is treated as resistant, so only
                // resistant entries carry a class.
                string drugProfileStr = string.Empty;
                string drugOne;
                string drugTwo;
                // A null interpretation becomes an empty string, which falls to the default case
                // and is counted as missing.
                switch (interpretation ?? "")
                {
                    // The "?"-suffixed codes are handled exactly like their firm counterparts.
                    case "NS":
                    case "R?":
                    case "NS?":
                    case "R":
                        drugOne = s_analysisLabDrugs[drugIndex].DrugProfileLetter;
                        drugTwo = s_analysisLabDrugs[drugIndex].DrugCodeDisplay;
                        drugProfileStr = s_analysisLabDrugs[drugIndex].DrugProfileClass;
                        // The ref parameter updates the caller's own variable, so a caller that
                        // passes 2 sees 3 after an "R".
                        numResistant += 1;
                        break;

                    case "I?":
                    case "SDD":
                    case "SDD?":
                    case "I":
                        // With the option off, intermediate results are profiled and counted
                        // exactly like resistant ones.
                        if (!Globals.s_analysisOptions.ProfileIntWithSusc)
                        {
                            drugOne = s_analysisLabDrugs[drugIndex].DrugProfileLetter;
                            // Only the BacTrack study uses DrugCode here; every other path uses
                            // DrugCodeDisplay, and blank widths are always taken from
                            // DrugCodeDisplay.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                            {
                                drugTwo = s_analysisLabDrugs[drugIndex].DrugCode;
                            }
                            else
                            {
                                drugTwo = s_analysisLabDrugs[drugIndex].DrugCodeDisplay;
                            }
                            drugProfileStr = s_analysisLabDrugs[drugIndex].DrugProfileClass;
                            numResistant += 1;
                            break;
                        }
                        else
                        {
                            drugOne = " ";
                            // Spaces as long as the display code keep the column width, so a
                            // three-character code gives three spaces.
                            drugTwo = new string(' ', Strings.Len(s_analysisLabDrugs[drugIndex].DrugCodeDisplay));
                            break;
                        }

                    case "S?":
                    case "S":
                        drugOne = " ";
                        drugTwo = new string(' ', Strings.Len(s_analysisLabDrugs[drugIndex].DrugCodeDisplay));
                        break;

                    // A lone "?" counts as missing and is shown as question marks, for example
                    // "???" for a three-character display code.
                    case "?":
                        drugOne = "?";
                        numMissing += 1;
                        drugTwo = new string('?', Strings.Len(s_analysisLabDrugs[drugIndex].DrugCodeDisplay));
                        // For this lab flag the result is still counted as missing but is shown
                        // blank.
                        if (Globals.s_narmsLab)
                        {
                            drugOne = " ";
                            drugTwo = new string(' ', Strings.Len(s_analysisLabDrugs[drugIndex].DrugCodeDisplay));
                        }
                        break;

                    // Any other value, including empty or unrecognised codes, counts as missing
                    // and is shown as dashes matching the display code length.
                    default:
                        drugOne = "-";
                        numMissing += 1;
                        drugTwo = new string('-', Strings.Len(s_analysisLabDrugs[drugIndex].DrugCodeDisplay));
                        if (Globals.s_narmsLab)
                        {
                            drugOne = " ";
                            drugTwo = new string(' ', Strings.Len(s_analysisLabDrugs[drugIndex].DrugCodeDisplay));
                        }
                        break;
                }
                // drugOne and drugTwo are assigned on every branch, so they are always set when
                // the result is built.
                return new ProfileInfo(drugOne, drugTwo, drugProfileStr);
            }
        }
    }
}
