/*
 * Moves keyboard focus between the form's data-entry fields and its antibiotic result boxes, one
 * keystroke at a time. Each mover scans DataEntryFieldList (used from index 1) until it accepts a
 * candidate. It then selects either that field or a box in _antibioticTextBoxes, which is
 * zero-based and indexed by drug number minus one, and finally calls AdjustDataEntryPosition. The
 * antibiotic boxes form a block of fields starting at FirstAntibioticTextBoxNumber, one per drug
 * up to UBound(DataEntryDrugs), so the field at FirstAntibioticTextBoxNumber + UBound is the first
 * one after the block. _dataEntryDrugPanels[CurrentPanelNumber, drug] gives each drug's position
 * in the selected panel, and zero means the drug has no place in it. The two helpers report their
 * choice only through ref parameters that the movers pass in.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// Moves focus down, or to the next box when AntibioticDownRight is "RIGHT". panelNum is
        /// the candidate field, and the loop runs until textAntibioticNumberFound is set. At the
        /// end, foundInAnotherPanel decides whether the antibiotic box antibioticNumber or the
        /// field panelNum gets the focus.
        /// </summary>
        private void TextBoxMoveDownOrRight(string AntibioticDownRight, bool SkipNonTestedAntibiotics)
        {
            int loopNumber = 0;               // Drug in the closest following panel position
            int panelNumber;                  // Data field of the current textbox
            int panelNum;                     // Current textbox number
            int currentPanelNo;               // Panel position of the current antibiotic
            bool textAntibioticNumberFound = false; // Target textbox found
            bool foundNextDrug = false;       // Next drug of the panel sequence found
            int nextDrugNumber = 0;           // Number of the next drug of the panel sequence
            int tempAntibioticNumber;         // Antibiotic number of a textbox
            // Remembers where the scan began, so that wrapping all the way round ends the loop.
            int theStartNumberOfTextBox;
            int lookUpAnotherPanel;           // Distance to another panel position
            int panelStart = 0;               // Closest distance to a following panel position
            bool foundInAnotherPanel = false; // Focus goes to an antibiotic textbox
            int antibioticNumber = 0;         // Antibiotic textbox to receive the focus
            panelNum = CurrentTextBoxNumber;
            theStartNumberOfTextBox = panelNum;
            do
            {
                // DataEntryFieldList is used from index 1, so a current number of zero is treated
                // as the first field.
                if (panelNum == 0) panelNum = 1;
                panelNumber = Conversions.ToInteger(DataEntryFieldList[panelNum].Tag);
                // General fields, and antibiotic boxes while the combo's first entry is selected,
                // are walked one field at a time. An antibiotic box with a panel selected goes to
                // the panel-order branch instead. panelNum changes on each pass, so a rejected
                // candidate that is an antibiotic box sends the next pass into that branch.
                if ((DataEntryFields[panelNumber].dbType ?? "") != (FieldTypes.Antibiotic ?? "") || AntibioticPanelsComboBox.SelectedIndex == 0)
                {
                    textAntibioticNumberFound = false;
                    if (panelNum < DataEntryFieldList.Count)
                        panelNum = panelNum + 1; // Move to 1 below
                    else
                        panelNum = 1; // Bottom of the textline, move to beginning of same line

                    // Entering the antibiotic block from above lands on the first drug of the
                    // panel sequence, not on the first box by number.
                    if (panelNum == FirstAntibioticTextBoxNumber)
                    {
                        FindFirstAntibioticInPanelSequence(ref antibioticNumber, ref textAntibioticNumberFound, ref panelNum, ref foundInAnotherPanel);
                    }
                    else
                    {
                        TextBox nextTextBox = DataEntryFieldList[panelNum];
                        // Hidden or disabled fields are never accepted here; the loop moves on
                        // past them.
                        if ((Conversions.ToBoolean((Conversions.ToBoolean(nextTextBox.Visible) & Conversions.ToBoolean(nextTextBox.Enabled)) ? true : false)))
                        {
                            // Moving down into an antibiotic box needs the extra checks below,
                            // while "RIGHT" accepts any usable box.
                            if ((DataEntryFields[Conversions.ToInteger(nextTextBox.Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? "")
                                && AntibioticDownRight != "RIGHT")
                            {
                                if (SkipNonTestedAntibiotics)
                                {
                                    // With the first combo entry selected, a box is accepted only
                                    // if its drug has a nonzero position for CurrentPanelNumber.
                                    // For example, FirstAntibioticTextBoxNumber 10 and panelNum 12
                                    // give drug 3.
                                    if (AntibioticPanelsComboBox.SelectedIndex == 0)
                                    {
                                        tempAntibioticNumber = panelNum - FirstAntibioticTextBoxNumber + 1;
                                        if (_dataEntryDrugPanels[CurrentPanelNumber, tempAntibioticNumber] != 0)
                                        {
                                            textAntibioticNumberFound = true;
                                        }
                                    }
                                    else
                                    {
                                        FindFirstAntibioticInPanelSequence(ref antibioticNumber, ref textAntibioticNumberFound, ref panelNum, ref foundInAnotherPanel);
                                    }

                                }
                                else
                                {
                                    if ((DataEntryFields[Conversions.ToInteger(nextTextBox.Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                                    {
                                        // Moving down from one antibiotic box accepts only a box
                                        // with the same Left, so the move keeps its column. Coming
                                        // from a general field, any usable antibiotic box is
                                        // taken.
                                        if ((DataEntryFields[Conversions.ToInteger(ActiveControl.Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                                        {
                                            if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(nextTextBox.Left, ActiveControl.Left, false)))
                                            {
                                                textAntibioticNumberFound = true;
                                            }
                                        }
                                        else
                                        {
                                            textAntibioticNumberFound = true;
                                        }
                                    }
                                    else
                                    {
                                        textAntibioticNumberFound = true;
                                    }
                                }

                            }
                            else
                            {
                                textAntibioticNumberFound = true;
                            }
                        }
                    }
                    // After a full wrap back to the starting field the loop stops, and focus
                    // returns to that field.
                    if (panelNum == theStartNumberOfTextBox)
                        textAntibioticNumberFound = true; // Drop out - No more textboxes on annother line
                }
                else
                {
                    // Panel-order moves read the current drug from CurrentTextBoxNumber, not from
                    // panelNum.
                    if (SkipNonTestedAntibiotics)
                    {
                        // Look for the drug position
                        tempAntibioticNumber = CurrentTextBoxNumber - FirstAntibioticTextBoxNumber + 1;
                        // currentPanelNo is the current drug's position in the selected panel; the
                        // loop looks for the drug holding the position one higher.
                        currentPanelNo = _dataEntryDrugPanels[CurrentPanelNumber, tempAntibioticNumber];
                        for (int s = 1, loopTo = Information.UBound(DataEntryDrugs, 1); s <= loopTo; s++)
                        {
                            if (_dataEntryDrugPanels[CurrentPanelNumber, s] == currentPanelNo + 1)
                            {
                                // Only the first drug with that next position is considered. If it
                                // is hidden or disabled, the search stops and the nearest-later
                                // search below is used.
                                if ((_antibioticTextBoxes[s - 1].Visible && _antibioticTextBoxes[s - 1].Enabled))
                                {
                                    foundNextDrug = true;
                                    nextDrugNumber = s;
                                    break;
                                }
                                else
                                {
                                    break;
                                }
                            }
                        }
                        if (foundNextDrug == false)
                        {
                            // The nearest-later search runs only when the scan is not on the last
                            // field.
                            if (panelNum < DataEntryFieldList.Count)
                            {
                                // Look for closest next panel
                                for (int s = 1, loopTo1 = Information.UBound(DataEntryDrugs, 1); s <= loopTo1; s++)
                                {
                                    if ((_antibioticTextBoxes[s - 1].Visible && _antibioticTextBoxes[s - 1].Enabled))
                                    {
                                        // Distances are taken only from the current position
                                        // forward. For example, from position 3 with usable drugs
                                        // at positions 5 and 7, the distances are 2 and 4, so the
                                        // drug at position 5 wins. A panelStart of 0 means nothing
                                        // has been found yet.
                                        lookUpAnotherPanel = _dataEntryDrugPanels[CurrentPanelNumber, s] - currentPanelNo;
                                        if (lookUpAnotherPanel > 0)
                                        {
                                            if (lookUpAnotherPanel < panelStart || panelStart == 0)
                                            {
                                                panelStart = lookUpAnotherPanel;
                                                loopNumber = s;
                                            }
                                        }
                                    }
                                }
                                if (panelStart != 0)
                                {
                                    foundNextDrug = true;
                                    nextDrugNumber = loopNumber;
                                    foundInAnotherPanel = true;
                                    antibioticNumber = nextDrugNumber;
                                }
                                else
                                {
                                    foundNextDrug = false;
                                    foundInAnotherPanel = false;
                                    // With no later drug in the panel, focus goes to the field
                                    // just after the antibiotic block, wrapping to the first field
                                    // when the block ends the list.
                                    panelNum = FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1);
                                    if (panelNum > DataEntryFieldList.Count)
                                        panelNum = 1; // Back to the first textbox
                                }
                                textAntibioticNumberFound = true;
                            }
                            else
                            {
                                // On the last field this fallback leaves textAntibioticNumberFound
                                // false, so the loop runs again from the chosen field.
                                foundNextDrug = false;
                                foundInAnotherPanel = false;
                                panelNum = FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1);
                                if (panelNum > DataEntryFieldList.Count)
                                    panelNum = 1; // Back to the first textbox
                            }
                        }
                        else
                        {
                            foundInAnotherPanel = true;
                            antibioticNumber = nextDrugNumber;
                            textAntibioticNumberFound = true;
                        }
                    }
                    else
                    {
                        if (panelNum < DataEntryFieldList.Count)
                            panelNum = panelNum + 1; // Move to 1 below
                        else
                            panelNum = 1; // Bottom of the textline, move to beginning of same line
                        // Get the text box # of the antibiotic
                        tempAntibioticNumber = CurrentTextBoxNumber - FirstAntibioticTextBoxNumber + 1;
                        antibioticNumber = 0;
                        // "RIGHT" steps one place along the panel sequence and a down move steps
                        // four places.
                        int loopForTo = AntibioticDownRight == "RIGHT" ? 1 : AbxPerRow;
                        var loopTo2 = Information.UBound(DataEntryDrugs) - 1;
                        for (int s = 1; s <= loopTo2; s++)
                        {
                            // _drugNumberInPanelSequence is indexed by the current drug's
                            // TestMethod and a sequence place, and it holds a drug number. This
                            // loop finds the current drug's place; for example, a drug at place 6
                            // moving down targets the drug at place 10.
                            if (_drugNumberInPanelSequence[Conversions.ToInteger(DataEntryDrugs[tempAntibioticNumber].TestMethod), s] == tempAntibioticNumber)
                            {
                                // A step past UBound(DataEntryDrugs) gives no target, and a stored
                                // 0 also counts as none.
                                if (s + loopForTo <= Information.UBound(DataEntryDrugs))
                                {
                                    antibioticNumber = _drugNumberInPanelSequence[Conversions.ToInteger(DataEntryDrugs[tempAntibioticNumber].TestMethod), s + loopForTo];
                                    if (antibioticNumber > 0)
                                    {
                                        foundInAnotherPanel = true;
                                    }
                                    else
                                    {
                                        foundInAnotherPanel = false;
                                    }
                                }
                                else
                                {
                                    antibioticNumber = 0;
                                }
                                break;
                            }
                        }
                        // With no target, focus leaves the antibiotic block for the field after
                        // it, wrapping to the first field.
                        if (antibioticNumber == 0)
                        {
                            panelNum = FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1);
                            if (panelNum > DataEntryFieldList.Count)
                                panelNum = 1; // Back to the first textbox
                            foundInAnotherPanel = false;
                        }
                        textAntibioticNumberFound = true;
                    }
                }

            } while (textAntibioticNumberFound == false);
            // Position the focus
            if (foundInAnotherPanel)
            {
                // Drug numbers start at 1 while _antibioticTextBoxes starts at 0.
                _antibioticTextBoxes[antibioticNumber - 1].Select();
            }
            else
            {
                DataEntryFieldList[panelNum].Select();
            }
            // AdjustDataEntryPosition runs after every move, whichever control received the focus.
            AdjustDataEntryPosition();
        }

        /// <summary>
        /// Picks the usable (visible and enabled) drug with the lowest positive position in the
        /// selected panel, falling back to the lowest-numbered usable drug. If there is none, it
        /// only advances theNextTextBoxNumber. Results come back through the ref parameters.
        /// </summary>
        private void FindFirstAntibioticInPanelSequence(ref int theAntibioticNumber, ref bool ifFoundTextBox, ref int theNextTextBoxNumber, ref bool ifSetFocusToAntibioticBox)
        {
            int firstPanel;
            // A position must be below this limit to qualify, and the limit drops to each accepted
            // position, so the scan keeps the smallest. For example, with UBound 5 and positions
            // 4, 2, 3 for drugs 1 to 3, drug 2 is chosen. Position 1 cannot be beaten and ends the
            // scan early.
            int lastVisibleAntibiotic = Information.UBound(DataEntryDrugs, 1);
            int panelNumber;
            panelNumber = 0;
            // firstPanel holds Conversions.ToInteger of a Boolean and is only compared with
            // ToInteger(false), so it works as a found flag.
            firstPanel = Conversions.ToInteger(false);
            for (int panelNum = 1, loopTo = Information.UBound(DataEntryDrugs, 1); panelNum <= loopTo; panelNum++)
            {
                if (_dataEntryDrugPanels[CurrentPanelNumber, panelNum] < lastVisibleAntibiotic
                    && _dataEntryDrugPanels[CurrentPanelNumber, panelNum] > 0
                    && _antibioticTextBoxes[panelNum - 1].Visible
                    && _antibioticTextBoxes[panelNum - 1].Enabled)
                {
                    panelNumber = panelNum;
                    lastVisibleAntibiotic = _dataEntryDrugPanels[CurrentPanelNumber, panelNum];
                    if (lastVisibleAntibiotic == 1)
                        break;
                }
            }
            // No drug in the panel is usable, so the first visible and enabled box by drug number
            // is taken.
            if (panelNumber == 0)
            {
                for (int panelNum = 1, loopTo1 = Information.UBound(DataEntryDrugs, 1); panelNum <= loopTo1; panelNum++)
                {
                    if (_antibioticTextBoxes[panelNum - 1].Visible && _antibioticTextBoxes[panelNum - 1].Enabled)
                    {
                        panelNumber = panelNum;
                        firstPanel = Conversions.ToInteger(true);
                        break;
                    }
                }
            }
            else
            {
                firstPanel = Conversions.ToInteger(true);
            }
            // With nothing usable, ifFoundTextBox is left as the caller passed it, and the next
            // field number advances with wraparound so the caller's loop carries on from there.
            if (firstPanel == Conversions.ToInteger(false))
            {
                if (theNextTextBoxNumber < DataEntryFieldList.Count)
                {
                    theNextTextBoxNumber = theNextTextBoxNumber + 1;
                }
                else
                {
                    theNextTextBoxNumber = 1;
                }
            }
            else
            {
                ifSetFocusToAntibioticBox = true;
                theAntibioticNumber = panelNumber;
                ifFoundTextBox = true;
            }
        }

        /// <summary>
        /// Moves focus up a field, or with "LEFT" to a previous antibiotic. currentTextBoxNumber
        /// walks backwards with wraparound, and the loop ends when a target is accepted or the scan
        /// is back at the starting field.
        /// </summary>
        private void TextBoxMoveUpOrLeft(string AntibioticUpLeft)
        {
            int currentTextBoxNumber = CurrentTextBoxNumber; // Current textbox number
            int theStartBoxNumber = currentTextBoxNumber;
            int panelNumber;                 // Data field of the current textbox
            int antibioticNumber = 0;        // Antibiotic textbox to receive the focus
            bool ifFoundTextBox = false;     // Found the target textbox
            bool ifSetFocusToAntibioticBox = false; // Set focus to an antibiotic textbox
            // Move cursor up 1 line or left 1 textbox

            do
            {
                panelNumber = Conversions.ToInteger(DataEntryFieldList[currentTextBoxNumber].Tag);
                if ((DataEntryFields[panelNumber].dbType ?? "") != (FieldTypes.Antibiotic ?? ""))
                {
                    ifFoundTextBox = false;
                    // From the field just after the antibiotic block, moving up goes to the last
                    // visible antibiotic in panel order. GetLastVisibleAntibiotic always sets
                    // ifFoundTextBox, which ends the loop.
                    if (currentTextBoxNumber == FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1))
                    {
                        // Use logic to skip an unused antibiotic panel
                        GetLastVisibleAntibiotic(ref antibioticNumber, ref ifFoundTextBox, ref ifSetFocusToAntibioticBox);
                    }
                    else
                    {
                        if (currentTextBoxNumber > 1)
                        {
                            currentTextBoxNumber = currentTextBoxNumber - 1; // Move 1 Up
                        }
                        else
                        {
                            // Wrapping from the first field goes to the last one; if that is an
                            // antibiotic box, the last visible antibiotic is chosen instead.
                            currentTextBoxNumber = DataEntryFieldList.Count; // Move to last textbox
                                                                             // Help prevent entering 'inactive' panels
                            if ((DataEntryFields[Conversions.ToInteger(DataEntryFieldList[currentTextBoxNumber].Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                            {
                                GetLastVisibleAntibiotic(ref antibioticNumber, ref ifFoundTextBox, ref ifSetFocusToAntibioticBox);
                            }
                        }
                        TextBox nextTextBox = DataEntryFieldList[currentTextBoxNumber];
                        // Hidden or disabled candidates are passed over, and the loop keeps moving
                        // up.
                        if ((Conversions.ToBoolean((Conversions.ToBoolean(nextTextBox.Visible) & Conversions.ToBoolean(nextTextBox.Enabled)) ? true : false))) // Not a blank panel
                        {
                            // A general field, or any antibiotic box when moving "LEFT", ends the
                            // search; an antibiotic candidate is redirected to the last visible
                            // antibiotic.
                            if ((DataEntryFields[Conversions.ToInteger(nextTextBox.Tag)].dbType ?? "") != (FieldTypes.Antibiotic ?? "") || AntibioticUpLeft == "LEFT")
                            {
                                if ((DataEntryFields[Conversions.ToInteger(nextTextBox.Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                                {
                                    GetLastVisibleAntibiotic(ref antibioticNumber, ref ifFoundTextBox, ref ifSetFocusToAntibioticBox);
                                }
                                ifFoundTextBox = true;
                            }
                            else
                            {
                                if ((DataEntryFields[Conversions.ToInteger(nextTextBox.Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                                {
                                    if ((DataEntryFields[Conversions.ToInteger(ActiveControl.Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                                    {
                                        // Moving up from one antibiotic box to another accepts
                                        // only a box with the same Left, which keeps the column.
                                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(nextTextBox.Left, ActiveControl.Left, false)))
                                        {
                                            ifFoundTextBox = true;
                                        }
                                    }
                                    else
                                    {
                                        // Coming up from a general field into an antibiotic box,
                                        // focus goes to the last visible antibiotic.
                                        GetLastVisibleAntibiotic(ref antibioticNumber, ref ifFoundTextBox, ref ifSetFocusToAntibioticBox);
                                        ifFoundTextBox = true;
                                    }
                                }
                                else
                                {
                                    GetLastVisibleAntibiotic(ref antibioticNumber, ref ifFoundTextBox, ref ifSetFocusToAntibioticBox);
                                    ifFoundTextBox = true;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Panel is an antibiotic
                    if (AntibioticUpLeft == "LEFT")
                    {
                        // GetPreviousAntibioticNumber always sets ifFoundTextBox, which ends the
                        // loop on the antibiotic before, or on the field before the antibiotics.
                        GetPreviousAntibioticNumber(AntibioticUpLeft, ref antibioticNumber, ref currentTextBoxNumber, ref ifFoundTextBox, ref ifSetFocusToAntibioticBox);
                    }
                    else // Moving up
                    {
                        // Moving up from an antibiotic box checks the current box itself, not a
                        // new candidate.
                        TextBox nextTextBox = DataEntryFieldList[currentTextBoxNumber];

                        if ((Conversions.ToBoolean((Conversions.ToBoolean(nextTextBox.Visible) & Conversions.ToBoolean(nextTextBox.Enabled)) ? true : false)))
                        {
                            if ((DataEntryFields[Conversions.ToInteger(nextTextBox.Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                            {
                                if ((DataEntryFields[Conversions.ToInteger(ActiveControl.Tag)].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                                {
                                    // antibioticNumber becomes the current drug's number, found
                                    // through FieldTextBoxNumber for the field in the Tag, before
                                    // GetPreviousAntibioticNumber uses it.
                                    antibioticNumber = FieldTextBoxNumber[(int)Math.Round(Conversion.Val(DataEntryFieldList[currentTextBoxNumber].Tag))] - FirstAntibioticTextBoxNumber + 1;
                                    GetPreviousAntibioticNumber(AntibioticUpLeft, ref antibioticNumber, ref currentTextBoxNumber, ref ifFoundTextBox, ref ifSetFocusToAntibioticBox);
                                    // In a do-while, continue jumps to the loop condition, which
                                    // ends the loop, as ifFoundTextBox is now set.
                                    continue;
                                }
                            }
                            // Otherwise focus stays on the current field rather than on an
                            // antibiotic box.
                            ifSetFocusToAntibioticBox = false;
                            ifFoundTextBox = true;
                        }
                        else
                        {
                            GetLastVisibleAntibiotic(ref antibioticNumber, ref ifFoundTextBox, ref ifSetFocusToAntibioticBox);
                        }
                    }
                }

            } while (ifFoundTextBox != true & currentTextBoxNumber != theStartBoxNumber);
            if (ifSetFocusToAntibioticBox)
            {
                // Drug numbers start at 1 while _antibioticTextBoxes starts at 0.
                _antibioticTextBoxes[antibioticNumber - 1].Select();
            }
            else
            {
                DataEntryFieldList[currentTextBoxNumber].Select();
            }
            AdjustDataEntryPosition();
        }

        /// <summary>
        /// Chooses the visible antibiotic with the highest position in the current panel, checking
        /// only Visible and not Enabled. It falls back to the highest-numbered visible drug and
        /// always marks the search as found.
        /// </summary>
        private void GetLastVisibleAntibiotic(ref int theAntibioticNumber, ref bool ifFoundTextBox, ref bool ifSetFocusToAntibioticBox)
        {
            int lastVisibleTextBox = 0;
            int panelNumber;
            panelNumber = 0;
            // For panel 0, the highest-numbered visible drug is taken, and its position in row 0
            // decides whether the fallback below replaces it.
            if (CurrentPanelNumber == 0)
            {
                for (int panelNum = Information.UBound(DataEntryDrugs, 1); panelNum >= 1; panelNum += -1)
                {
                    if (_antibioticTextBoxes[panelNum - 1].Visible == true)
                    {
                        lastVisibleTextBox = _dataEntryDrugPanels[CurrentPanelNumber, panelNum];
                        panelNumber = panelNum;
                        break;
                    }
                }
            }
            else
            {
                for (int panelNum = Information.UBound(DataEntryDrugs, 1); panelNum >= 1; panelNum += -1)
                {
                    // Use Panel Number as readjusted panelNumber
                    if (_dataEntryDrugPanels[CurrentPanelNumber, panelNum] > lastVisibleTextBox && _antibioticTextBoxes[panelNum - 1].Visible == true)
                    {
                        lastVisibleTextBox = _dataEntryDrugPanels[CurrentPanelNumber, panelNum];
                        panelNumber = panelNum;
                        if (lastVisibleTextBox == Information.UBound(DataEntryDrugs, 1))
                            break;
                    }
                }
            }
            // If nothing was found or the position found is 0, the highest-numbered visible drug
            // is used. If none is visible, theAntibioticNumber and ifSetFocusToAntibioticBox stay
            // as the caller passed them.
            if (lastVisibleTextBox == 0)
            {
                if (Information.UBound(DataEntryDrugs, 1) > 0)
                {
                    for (int panelNum = Information.UBound(DataEntryDrugs, 1); panelNum >= 1; panelNum += -1)
                    {
                        if (_antibioticTextBoxes[panelNum - 1].Visible == true)
                        {
                            lastVisibleTextBox = panelNum;
                            break;
                        }
                    }
                    if (lastVisibleTextBox > 0)
                    {
                        theAntibioticNumber = lastVisibleTextBox;
                        ifSetFocusToAntibioticBox = true;
                    }
                }
            }
            else
            {
                theAntibioticNumber = panelNumber;
                ifSetFocusToAntibioticBox = true;
            }
            // This is set even when nothing was found, so every caller's loop stops after this
            // call.
            ifFoundTextBox = true;
        }
    }
}
