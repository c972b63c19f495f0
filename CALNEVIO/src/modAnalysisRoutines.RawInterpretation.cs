/*
 * Turns raw susceptibility results into interpretation codes, builds a shared ladder of MIC
 * display values and searches it, reads one character from a fixed-column record, and formats
 * week-of-year labels. GetRawInterpretation first handles the breakpoint type. "Intrinsic" and
 * "ECOFF" results, and negative code values, are answered directly. Only then does it compare the
 * number against the breakpoints, choosing the comparison style from Globals.s_mic for the test
 * method and the rounding from Globals.s_analysisOptions. DefineAcceptableMicValues replaces
 * Globals.s_micUsualValues, and FindNearestAcceptibleMicIndex reads that same array, so the ladder
 * must be defined before any index is looked up.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        private static float R;

        /// <summary>
        /// Reads all its ref parameters but never assigns them. The result depends on
        /// breakpointType and then on the Globals.s_mic entry for TestMethod. Kind 0 treats larger
        /// values as better (above HighBreakPoint is S), while kinds 1 and 2 round the value up
        /// onto a dilution ladder, treat smaller values as better, and honour a leading "&lt;" or
        /// "&gt;" in DrugResultString. It returns string.Empty for absent results, "?" when
        /// breakpoints or the kind are unusable, and otherwise a code such as S, I, R, SDD, NS, WT
        /// or NWT, with "?" marking uncertainty.
        /// </summary>
        public static string GetRawInterpretation(ref float DrugResultValue, ref string DrugResultString, Drug.TestCodes TestMethod, ref float LowBreakPoint, ref float HighBreakPoint, string breakpointType, bool intermediateRangeIsSDD)
        {
            float ConvertedResult = default;
            string Result;
            // A low breakpoint of exactly 500 or 1000 always turns off rounding; otherwise the
            // global DoNotRoundHalfDilutions option decides. For example, with LowBreakPoint 500 a
            // value of 300 is compared as 300 rather than being rounded up to 512.
            bool UseExactValue = LowBreakPoint == 500f || LowBreakPoint == 1000f ? true : Globals.s_analysisOptions.DoNotRoundHalfDilutions;
            // A null breakpointType becomes "" and so takes the default branch, like any
            // unrecognised type.
            switch (breakpointType ?? "")
            {
                case "Intrinsic":
                    {
                        // Only 0 gives no interpretation; every other value, including negative
                        // code values, is reported as R.
                        if (DrugResultValue == 0f)
                        {
                            return string.Empty;
                        }

                        return "R";
                    }

                case "ECOFF":
                    {
                        // Values from -11 through 0 are the coded or empty results handled by the
                        // default branch, so under ECOFF they produce no text instead of a WT/NWT
                        // comparison.
                        if (-11f <= DrugResultValue && DrugResultValue <= 0f)
                        {
                            return string.Empty;
                        }

                        // The Globals.s_mic entry for the test method selects the comparison
                        // style; any kind other than 0, 1 or 2 yields "?".
                        switch (Globals.s_mic[(int)TestMethod])
                        {
                            case 0:
                                {
                                    // Equality counts against WT: with HighBreakPoint 20, a value
                                    // of 21 gives WT and a value of 20 gives NWT.
                                    return DrugResultValue > HighBreakPoint ? "WT" : "NWT";
                                }

                            case 1:
                            case 2:
                                {
                                    {
                                        // A zero LowBreakPoint means no cut-off is defined, which
                                        // is answered with "?".
                                        if (LowBreakPoint != 0f)
                                        {
                                            if (!UseExactValue)
                                            {
                                                // Exactly 500 and 1000 are kept as they are, so they
                                                // are not pushed up to 512 and 1024 by the ladder
                                                // below.
                                                switch (DrugResultValue)
                                                {
                                                    case 500f:
                                                    case 1000f:
                                                        {
                                                            ConvertedResult = DrugResultValue;
                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            // Rounds up to the smallest ladder step that is not
                                                            // below the value; both series (.015/.03/.06/.12 and
                                                            // .016/.032/.064/.125) are present, so a value
                                                            // already on either one stays put. Examples: 0.1
                                                            // becomes 0.12, 3 becomes 4, 0.014 becomes 0.015.
                                                            // Values at or below .001 and above 2048 pass
                                                            // through unchanged.
                                                            if (DrugResultValue <= .001f)
                                                            {
                                                                ConvertedResult = DrugResultValue;
                                                            }
                                                            else if (DrugResultValue <= .002f)
                                                            {
                                                                ConvertedResult = 0.002f;
                                                            }
                                                            else if (DrugResultValue <= .004f)
                                                            {
                                                                ConvertedResult = 0.004f;
                                                            }
                                                            else if (DrugResultValue <= .008f)
                                                            {
                                                                ConvertedResult = 0.008f;
                                                            }
                                                            else if (DrugResultValue <= .015f)
                                                            {
                                                                ConvertedResult = .015f;
                                                            }
                                                            else if (DrugResultValue <= .016f)
                                                            {
                                                                ConvertedResult = .016f;
                                                            }
                                                            else if (DrugResultValue <= .03f)
                                                            {
                                                                ConvertedResult = .03f;
                                                            }
                                                            else if (DrugResultValue <= .032f)
                                                            {
                                                                ConvertedResult = .032f;
                                                            }
                                                            else if (DrugResultValue <= .06f)
                                                            {
                                                                ConvertedResult = .06f;
                                                            }
                                                            else if (DrugResultValue <= .064f)
                                                            {
                                                                ConvertedResult = 0.064f;
                                                            }
                                                            else if (DrugResultValue <= .12f)
                                                            {
                                                                ConvertedResult = 0.12f;
                                                            }
                                                            else if (DrugResultValue <= .125f)
                                                            {
                                                                ConvertedResult = 0.125f;
                                                            }
                                                            else if (DrugResultValue <= .25f)
                                                            {
                                                                ConvertedResult = .25f;
                                                            }
                                                            else if (DrugResultValue <= .5f)
                                                            {
                                                                ConvertedResult = .5f;
                                                            }
                                                            else if (DrugResultValue <= 1.0f)
                                                            {
                                                                ConvertedResult = 1.0f;
                                                            }
                                                            else if (DrugResultValue <= 2.0f)
                                                            {
                                                                ConvertedResult = 2.0f;
                                                            }
                                                            else if (DrugResultValue <= 4.0f)
                                                            {
                                                                ConvertedResult = 4.0f;
                                                            }
                                                            else if (DrugResultValue <= 8.0f)
                                                            {
                                                                ConvertedResult = 8.0f;
                                                            }
                                                            else if (DrugResultValue <= 16.0f)
                                                            {
                                                                ConvertedResult = 16.0f;
                                                            }
                                                            else if (DrugResultValue <= 32.0f)
                                                            {
                                                                ConvertedResult = 32.0f;
                                                            }
                                                            else if (DrugResultValue <= 64.0f)
                                                            {
                                                                ConvertedResult = 64.0f;
                                                            }
                                                            else if (DrugResultValue <= 128.0f)
                                                            {
                                                                ConvertedResult = 128.0f;
                                                            }
                                                            else if (DrugResultValue <= 256.0f)
                                                            {
                                                                ConvertedResult = 256.0f;
                                                            }
                                                            else if (DrugResultValue <= 512.0f)
                                                            {
                                                                ConvertedResult = 512.0f;
                                                            }
                                                            else if (DrugResultValue <= 1024.0f)
                                                            {
                                                                ConvertedResult = 1024.0f;
                                                            }
                                                            else if (DrugResultValue <= 2048.0f)
                                                            {
                                                                ConvertedResult = 2048.0f;
                                                            }
                                                            else if (DrugResultValue > 2048.0f)
                                                            {
                                                                ConvertedResult = DrugResultValue;
                                                            }

                                                            break;
                                                        }
                                                }
                                            }
                                            else
                                            {
                                                ConvertedResult = DrugResultValue;
                                            }

                                            // Only a leading "<" or ">" counts as a qualifier; any
                                            // other first character, or none, is treated as an
                                            // exact reading.
                                            string comparitor = Microsoft.VisualBasic.Strings.Left(DrugResultString, 1);
                                            if (comparitor == "<" || comparitor == ">")
                                            {
                                                if (comparitor == ">")
                                                {
                                                    // A ">" reading means the true value lies above the
                                                    // one shown, so it is certain NWT only when it
                                                    // already exceeds the cut-off. Example with
                                                    // LowBreakPoint 4: ">8" gives NWT, but ">2" gives
                                                    // NWT? because the true value could still be at or
                                                    // below 4.
                                                    return ConvertedResult > LowBreakPoint ? "NWT" : "NWT?";
                                                }
                                                else
                                                {
                                                    // A "<" reading is certain WT only at or below the
                                                    // cut-off. With LowBreakPoint 4, "<2" gives WT and
                                                    // "<8" gives WT?.
                                                    return ConvertedResult <= LowBreakPoint ? "WT" : "WT?";
                                                }
                                            }
                                            else // No qualifier 
                                            {
                                                // Compared after rounding: with LowBreakPoint 4, a
                                                // value of 3 rounds to 4 and gives WT, while 5
                                                // rounds to 8 and gives NWT.
                                                return ConvertedResult <= LowBreakPoint ? "WT" : "NWT";
                                            }
                                        }
                                        else
                                        {
                                            return "?";
                                        }
                                    }
                                }

                            default:
                                {
                                    return "?";
                                }
                        }
                    }

                default:
                    {
                        // Zero and the codes -1 to -11 are already interpretations and map
                        // straight to their text; any other value leaves this switch and is
                        // compared numerically below.
                        switch (DrugResultValue)
                        {
                            case 0f:
                                {
                                    return string.Empty;
                                }

                            case -1f:
                                {
                                    return "S";
                                }

                            case -2f:
                                {
                                    return "I";
                                }

                            case -3f:
                                {
                                    return "R";
                                }

                            case -4f:
                                {
                                    return "?";
                                }

                            case -5f:
                                {
                                    return "NS";
                                }

                            case -6f:
                                {
                                    return "R?";
                                }

                            case -7f:
                                {
                                    return "S?";
                                }

                            case -8f:
                                {
                                    return "I?";
                                }

                            case -9f:
                                {
                                    return "SDD";
                                }

                            case -10f:
                                {
                                    return "SDD?";
                                }

                            case -11f:
                                {
                                    return "NS?";
                                }

                            default:
                                {
                                    // Positive values and negatives outside -1 to -11 reach this
                                    // break and go on to the breakpoint comparison.
                                    break;
                                }
                        }

                        break;
                    }
            }

            // Reached only from the default breakpoint type, because the "Intrinsic" and "ECOFF"
            // branches return on every path.
            switch (Globals.s_mic[(int)TestMethod])
            {
                case 0:
                    {
                        // When HighBreakPoint equals one less than
                        // AMR_Engine.Constants.Disk.MaximumDiskMeasurement, S can never be
                        // returned: values below LowBreakPoint give R and all others give the
                        // intermediate code. With LowBreakPoint 15, a value of 12 gives R and 15
                        // gives I (or SDD).
                        if (HighBreakPoint == Convert.ToSingle(AMR_Engine.Constants.Disk.MaximumDiskMeasurement - 1L))
                        {
                            return DrugResultValue < LowBreakPoint ? "R" : intermediateRangeIsSDD == true ? "SDD" : "I";
                        }
                        else if (HighBreakPoint != 0f)
                        {
                            float r = DrugResultValue;
                            // Example with LowBreakPoint 15 and HighBreakPoint 20: 14 gives R, 21
                            // gives S, and 15 through 20 give I (or SDD when
                            // intermediateRangeIsSDD). With LowBreakPoint 0 there is no
                            // intermediate zone, and values not above HighBreakPoint give NS.
                            return r < LowBreakPoint ? "R" : r > HighBreakPoint ? "S" : LowBreakPoint != 0 ? intermediateRangeIsSDD == true ? "SDD" : "I" : "NS";
                        }
                        else
                        {
                            // A zero HighBreakPoint means no usable breakpoints for this kind, so
                            // "?" is returned.
                            return "?";
                        }
                    }

                case 1:
                case 2:
                    {
                        // Without a low breakpoint no MIC comparison is possible, and "?" is
                        // returned.
                        if (LowBreakPoint != 0f)
                        {
                            // Uses the same round-up ladder and the same 500/1000 exceptions as
                            // the ECOFF branch, so both paths compare identical rounded values.
                            if (!UseExactValue)
                            {
                                switch (DrugResultValue)
                                {
                                    case 500f:
                                    case 1000f:
                                        {
                                            ConvertedResult = DrugResultValue;
                                            break;
                                        }

                                    default:
                                        {
                                            if (DrugResultValue <= .001f)
                                            {
                                                ConvertedResult = DrugResultValue;
                                            }
                                            else if (DrugResultValue <= .002f)
                                            {
                                                ConvertedResult = 0.002f;
                                            }
                                            else if (DrugResultValue <= .004f)
                                            {
                                                ConvertedResult = 0.004f;
                                            }
                                            else if (DrugResultValue <= .008f)
                                            {
                                                ConvertedResult = 0.008f;
                                            }
                                            else if (DrugResultValue <= .015f)
                                            {
                                                ConvertedResult = .015f;
                                            }
                                            else if (DrugResultValue <= .016f)
                                            {
                                                ConvertedResult = .016f;
                                            }
                                            else if (DrugResultValue <= .03f)
                                            {
                                                ConvertedResult = .03f;
                                            }
                                            else if (DrugResultValue <= .032f)
                                            {
                                                ConvertedResult = .032f;
                                            }
                                            else if (DrugResultValue <= .06f)
                                            {
                                                ConvertedResult = .06f;
                                            }
                                            else if (DrugResultValue <= .064f)
                                            {
                                                ConvertedResult = 0.064f;
                                            }
                                            else if (DrugResultValue <= .12f)
                                            {
                                                ConvertedResult = 0.12f;
                                            }
                                            else if (DrugResultValue <= .125f)
                                            {
                                                ConvertedResult = 0.125f;
                                            }
                                            else if (DrugResultValue <= .25f)
                                            {
                                                ConvertedResult = .25f;
                                            }
                                            else if (DrugResultValue <= .5f)
                                            {
                                                ConvertedResult = .5f;
                                            }
                                            else if (DrugResultValue <= 1.0f)
                                            {
                                                ConvertedResult = 1.0f;
                                            }
                                            else if (DrugResultValue <= 2.0f)
                                            {
                                                ConvertedResult = 2.0f;
                                            }
                                            else if (DrugResultValue <= 4.0f)
                                            {
                                                ConvertedResult = 4.0f;
                                            }
                                            else if (DrugResultValue <= 8.0f)
                                            {
                                                ConvertedResult = 8.0f;
                                            }
                                            else if (DrugResultValue <= 16.0f)
                                            {
                                                ConvertedResult = 16.0f;
                                            }
                                            else if (DrugResultValue <= 32.0f)
                                            {
                                                ConvertedResult = 32.0f;
                                            }
                                            else if (DrugResultValue <= 64.0f)
                                            {
                                                ConvertedResult = 64.0f;
                                            }
                                            else if (DrugResultValue <= 128.0f)
                                            {
                                                ConvertedResult = 128.0f;
                                            }
                                            else if (DrugResultValue <= 256.0f)
                                            {
                                                ConvertedResult = 256.0f;
                                            }
                                            else if (DrugResultValue <= 512.0f)
                                            {
                                                ConvertedResult = 512.0f;
                                            }
                                            else if (DrugResultValue <= 1024.0f)
                                            {
                                                ConvertedResult = 1024.0f;
                                            }
                                            else if (DrugResultValue <= 2048.0f)
                                            {
                                                ConvertedResult = 2048.0f;
                                            }
                                            else if (DrugResultValue > 2048.0f)
                                            {
                                                ConvertedResult = DrugResultValue;
                                            }

                                            break;
                                        }
                                }
                            }
                            else
                            {
                                ConvertedResult = DrugResultValue;
                            }

                            // As in the ECOFF branch, only "<" and ">" change the logic; any other
                            // leading character is treated as an exact value.
                            string comparitor = Microsoft.VisualBasic.Strings.Left(DrugResultString, 1);
                            if (comparitor == "<" || comparitor == ">")
                            {
                                if (comparitor == ">")
                                {
                                    // A ">" reading at or above HighBreakPoint is a certain R when
                                    // that breakpoint is set. When HighBreakPoint is 0, almost any
                                    // value reaches this test and gets NS, or NS? when it is not
                                    // above LowBreakPoint.
                                    if (ConvertedResult >= HighBreakPoint)
                                    {
                                        return HighBreakPoint != 0 ? "R" : ConvertedResult > LowBreakPoint ? "NS" : "NS?";
                                    }
                                    else
                                    {
                                        // Below HighBreakPoint, a ">" reading above the low
                                        // cut-off gives NS. Otherwise it gives R?. With Low 2 and
                                        // High 8: ">4" gives NS and ">1" gives R?.
                                        return ConvertedResult > LowBreakPoint ? "NS" : "R?";
                                    }
                                }
                                else
                                {
                                    // When the low breakpoint equals
                                    // AMR_Engine.Constants.MIC.MinimumMIC_Measurement, a "<"
                                    // reading gives the intermediate code. That code gains a "?"
                                    // when the rounded value is at or above HighBreakPoint.
                                    if (LowBreakPoint == Convert.ToSingle(AMR_Engine.Constants.MIC.MinimumMIC_Measurement))
                                    {
                                        return ConvertedResult >= HighBreakPoint ? intermediateRangeIsSDD == true ? "SDD?" : "I?" : intermediateRangeIsSDD == true ? "SDD" : "I";
                                    }
                                    else
                                    {
                                        // A "<" reading is a certain S only at or below
                                        // LowBreakPoint. With LowBreakPoint 2, "<1" gives S and
                                        // "<4" gives S?.
                                        return ConvertedResult <= LowBreakPoint ? "S" : "S?";
                                    }
                                }
                            }
                            else // no qualifier
                            {
                                // Example with Low 2 and High 8: 1 gives S, 3 rounds to 4 and
                                // gives I (or SDD), and 8 or more gives R. With HighBreakPoint 0,
                                // anything above the low cut-off gives NS instead of R.
                                return ConvertedResult <= LowBreakPoint ? "S" : ConvertedResult >= HighBreakPoint ? HighBreakPoint != 0f ? "R" : "NS" : intermediateRangeIsSDD == true ? "SDD" : "I";
                            }
                        }
                        else
                        {
                            return "?";
                        }
                    }

                default:
                    {
                        return "?";
                    }
            }
        }

        /// <summary>
        /// Returns one trimmed character of OldRecord at a 1-based position near OldStartColumn, or
        /// string.Empty when OldNumber is 0. The ref parameters are only read. Positive and
        /// negative offsets are not mirror images: with OldStartColumn 10, OldNumber 3 reads
        /// position 12, 1 reads 10 itself, -1 reads 9 and -3 reads 7.
        /// </summary>
        public static string OldGetDrugAsciiCode(ref string OldRecord, ref int OldStartColumn, ref int OldNumber)
        {
            switch (OldNumber)
            {
                case var @case when @case > 0:
                    {
                        // Trim turns a space at that position into an empty result.
                        return Microsoft.VisualBasic.Strings.Mid(OldRecord, OldStartColumn + OldNumber - 1, 1).Trim();
                    }

                case 0:
                    {
                        return string.Empty;
                    }

                default:
                    {
                        if (OldNumber < 0)
                        {
                            // Negative offsets do not subtract the extra 1 that positive offsets
                            // use, so -1 reads the column just before OldStartColumn.
                            return Microsoft.VisualBasic.Strings.Mid(OldRecord, OldStartColumn + OldNumber, 1).Trim();
                        }

                        break;
                    }
            }

            return string.Empty;
        }

        /// <summary>
        /// Replaces Globals.s_micUsualValues with a run of dilution labels that spans the two
        /// breakpoints. Index 0 is left null and entries 1..i hold five-character, right-aligned
        /// text: the first entry has an "L" prefix, the last a "G" prefix, and the plain values lie
        /// between.
        /// </summary>
        public static void DefineAcceptableMicValues(ref float TheLowMic, ref float TheHighMic)
        {
            // Two entries per doubling: each power-of-two step from .001 upward is followed by an
            // intermediate step, so ".002" sits at index 2 and each doubling moves two places.
            string[] MicBaseValues = new string[] { ".001", ".0015", ".002", ".003", ".004", ".006", ".008", ".012", ".016", ".023", ".032", ".047", ".064", ".094", ".125", ".19", ".25", ".38", ".5", ".75", "1", "1.5", "2", "3", "4", "6", "8", "12", "16", "24", "32", "48", "64", "96", "128", "192", "256", "384", "512", "768", "1024", "1536", "2048", "3072", "4096" };
            int i;

            // The position is measured from 0.002, but ".002" sits at index 2, so entry 1 lands
            // one doubling below TheLowMic. Example: TheLowMic 0.5 gives log2(250) ≈ 7.97, rounded
            // to 8, times 2 = 16, and MicBaseValues[16] is ".25". Low values off the doubling
            // series snap to the nearest doubling.
            int TheLowMicLocation = (short)System.Math.Round(System.Math.Log(TheLowMic / 0.002) / System.Math.Log(2d)) * 2;
            // This next formula creates the upper limit for how large a MIC breakpoint could be, namely twice the size of the LARGER (HighMic) breakpoint
            i = (short)System.Math.Round(System.Math.Log(TheHighMic / TheLowMic) / System.Math.Log(2d)) * 2 + 5;
            // i is 2k + 5, where k is the rounded number of doublings from TheLowMic to
            // TheHighMic. With 0.5 and 2, k is 2 and i is 9, so the array has 10 slots and slot 0
            // is never written.
            Globals.s_micUsualValues = new string[i + 1];
            // Counter + TheLowMicLocation - 1 must stay within the 45 table entries for every
            // counter below i, otherwise indexing throws IndexOutOfRangeException.
            for (int Counter = 1, loopTo = i; Counter <= loopTo; Counter++)
            {
                switch (Counter)
                {
                    case 1:
                        {
                            {
                                // Example continuing 0.5/2: entry 1 becomes "L.25", followed by
                                // .38, .5, .75, 1, 1.5, 2 and 3.
                                Globals.s_micUsualValues[Counter] = "L" + MicBaseValues[(Counter + TheLowMicLocation) - 1];
                                break;
                            }
                        }

                    // Case 1 is tested first, so when i is 1 the single entry gets the "L" form.
                    // The entry two places back is at counter 2k + 3, the step for TheHighMic, so
                    // the example ends in "G2", not "G3".
                    case var @case when @case == i:
                        {
                            {
                                // Trim is needed because the earlier entry has already been padded
                                // by the statement at the end of this loop.
                                Globals.s_micUsualValues[Counter] = "G" + Globals.s_micUsualValues[Counter - 2].Trim();
                                break;
                            }
                        }

                    default:
                        {
                            {
                                Globals.s_micUsualValues[Counter] = MicBaseValues[(Counter + TheLowMicLocation) - 1];
                                break;
                            }
                        }
                }

                // Right-aligns every entry in a five-character field. Text longer than five
                // characters keeps only its rightmost five.
                Globals.s_micUsualValues[Counter] = Microsoft.VisualBasic.Strings.Right(Microsoft.VisualBasic.Strings.Space(5) + Globals.s_micUsualValues[Counter], 5);
            }
        }

        /// <summary>
        /// Must be called after DefineAcceptableMicValues, whose array it reads. It returns the
        /// first index whose value is at or above MIC_Value. The "L" entry at index 1 matches
        /// anything up to its value, a "G" entry matches anything at or above its value, and index
        /// Count - 2 is never returned. With the ladder L.25, .38, .5, .75, 1, 1.5, 2, 3, G2: MIC
        /// 0.1 gives 1, 1.2 gives 6 and 2.5 gives 9.
        /// </summary>
        public static int FindNearestAcceptibleMicIndex(float MIC_Value)
        {
            // The loop starts at 1 because slot 0 is never filled by DefineAcceptableMicValues.
            List<string> microBaseValues = Globals.s_micUsualValues.ToList();
            for (int i = 1, loopTo = microBaseValues.Count - 1; i <= loopTo; i++)
            {
                // Trim removes the five-character padding so the prefix checks and parsing see the
                // bare label.
                string item = microBaseValues[i].Trim();
                // Only index 1 is tested for the "L" form; if MIC_Value is above that value the
                // loop simply moves on to index 2.
                if (i == 1 && item.StartsWith("L"))
                {
                    item = item.Remove(0, 1);
                    if (item.StartsWith("."))
                    {
                        item = $"0{item}";
                    }

                    // Entries that fail to parse are skipped silently, as are entries that do not
                    // match.
                    if (float.TryParse(item, NumberStyles.Float, CultureInfo.InvariantCulture, out float outVal))
                    {
                        if (MIC_Value <= outVal)
                        {
                            return i;
                        }
                    }
                }
                else if (i != microBaseValues.Count - 2)
                {
                    // Skipping Count - 2 leaves out the step just above TheHighMic (the "3" in the
                    // 0.5/2 example), so a MIC there falls through to the "G" entry and returns
                    // the last index.
                    if (item.StartsWith("G"))
                    {
                        item = item.Remove(0, 1);
                        if (item.StartsWith("."))
                        {
                            item = $"0{item}";
                        }

                        if (float.TryParse(item, NumberStyles.Float, CultureInfo.InvariantCulture, out float outVal))
                        {
                            // A "G" entry matches values at or above its own value: MIC 2.5
                            // matches "G2" at index 9.
                            if (MIC_Value >= outVal)
                            {
                                return i;
                            }
                        }
                    }
                    else
                    {
                        if (item.StartsWith("."))
                        {
                            item = $"0{item}";
                        }

                        if (float.TryParse(item, NumberStyles.Float, CultureInfo.InvariantCulture, out float outVal))
                        {
                            // Because the ladder ascends, the first plain entry not below
                            // MIC_Value is the smallest such value: MIC 1.2 skips 1 and matches
                            // "1.5" at index 6.
                            if (MIC_Value <= outVal)
                            {
                                return i;
                            }
                        }
                    }
                }
            }

            // Reached when no entry matches, for example when MIC_Value is NaN and every
            // comparison is false.
            throw new Exception("Couldn't find MIC usual value match.");
        }

        /// <summary>
        /// This function calculates the week of the year of a date, then formats it into a (week)-(year) format.
        /// 
        /// The caller can then use this information as needed.
        /// </summary>
        /// <param name="TheDate">The input date to parse</param>
        /// <param name="IfDisplay">Prefix the result with the localized initial of "Week" instead of "W"</param>
        /// <returns>The (week)-(year) formatted result</returns>
        public static string Week(DateTime TheDate, bool IfDisplay = false)
        {
            // DateDiff with DateInterval.Weekday counts whole seven-day spans from the first of
            // January to TheDate, where the year comes from the current culture's calendar. Adding
            // 1 makes days 1 to 7 week 1, so the eighth day of the year is week 2.
            string Week = (Microsoft.VisualBasic.DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Weekday, Microsoft.VisualBasic.DateAndTime.DateSerial(System.Threading.Thread.CurrentThread.CurrentCulture.Calendar.GetYear(TheDate), 1, 1), TheDate) + 1L).ToString();
            // Left-pads with zeros to three digits, so week 2 becomes "002" and week 53 becomes
            // "053".
            Week = Microsoft.VisualBasic.Strings.Right("000" + Week, 3);
            // Appends a hyphen and TheDate formatted with "yy" through ToInvarientString.
            Week += $"-{TheDate.ToInvarientString("yy")}";
            // Returns, for example, "W002-" followed by the two-digit year, or the same text led
            // by the first character of Resources.Week when IfDisplay is true.
            return IfDisplay ? Microsoft.VisualBasic.Strings.Left(Resources.Week, 1) + Week : $"W{Week}";
        }
    }
}
