/*
 * Moves keyboard focus between the data entry form's fields for arrow-style navigation, and treats
 * the block of antibiotic text boxes specially. TextBoxMoveDownOrRight and TextBoxMoveUpOrLeft
 * each start at CurrentTextBoxNumber and walk field positions, wrapping at both ends, until they
 * settle on a target. They then select either an antibiotic box or a field control and call
 * AdjustDataEntryPosition. Inside the antibiotic block, the step order comes from the panel order
 * numbers in _dataEntryDrugPanels for CurrentPanelNumber, or from _drugNumberInPanelSequence. The
 * helpers FindFirstAntibioticInPanelSequence and GetLastVisibleAntibiotic report through ref
 * parameters which antibiotic box to focus when entering the block forwards or backwards. Drug IDs
 * are 1-based while _antibioticTextBoxes is indexed from 0, so drug k maps to box k-1 and to field
 * position FirstAntibioticTextBoxNumber + k - 1.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;

using TorroTec;
using TorroTec.basicFunctions;
using static TorroTec.CalnevioConstants;

namespace CALNEVIO
{
    internal partial class DataEntryForm : TorroTec.FormTemplate
    {
        /// <summary>
        /// Helper method that moves the next text box down or right. If there is no more text box, then it returns back to the starting position.
        /// </summary>
        private void TextBoxMoveDownOrRight(string AntibioticDownRight, bool SkipNonTestedAntibiotics)
        {
            // d is the field position being examined and runs from 1 to DataEntryFieldList.Count
            // with wraparound. a1 holds the 1-based drug ID to focus, and ifFoundPreviousTextBox
            // decides whether that antibiotic box, rather than the field at d, gets the focus at
            // the end.
            int i;
            int a;
            int b;
            int c;
            int d;

            bool ifFound = false;
            bool ifFoundPreviousTextBox = false;
            int LowestAntibioticNumber = 0;

            bool ifFoundTextBox = false;
            int n;

            int saveTextBoxNumber;

            int a1 = 0;
            int b2 = 0;

            int n1;

            // The starting position is remembered so that a full lap of the fields ends the search
            // even when no field qualifies.
            d = this.CurrentTextBoxNumber;
            saveTextBoxNumber = d;
            do
            {
                // Position 0 is not used as a field position, so the search starts at the first
                // field instead.
                if (d == 0)
                    d = 1;

                c = Convert.ToInt32(Conversions.ToInteger(DataEntryFieldList[d].Tag));

                // This branch runs when the field at d is not an antibiotic, or when the panel
                // selector is at index 0. The panel-order stepping in the else branch only runs
                // for an antibiotic field with a panel chosen.
                if (DataEntryFields[c].dbType != FieldTypes.Antibiotic || AntibioticPanelsComboBox.SelectedIndex == 0)
                {
                    ifFound = false;
                    // Step forward one field, wrapping from the last position back to 1.
                    if (d < DataEntryFieldList.Count)
                        d += 1;
                    else
                        d = 1;

                    // On entering the antibiotic block from the field before it, focus goes to the
                    // antibiotic with the lowest panel order rather than the next box. If no
                    // antibiotic box is visible and enabled, the helper advances d and the loop
                    // keeps going.
                    if (d == FirstAntibioticTextBoxNumber)
                    {
                        // this is the first antibiotic (for the selected panel)
                        FindFirstAntibioticInPanelSequence(ref a1, ref ifFound, ref d, ref ifFoundPreviousTextBox);
                    }
                    else
                    {
                        var TheFieldPanel = DataEntryFieldList[d];
                        if (Conversions.ToBoolean(TheFieldPanel.Visible && TheFieldPanel.Enabled))
                        {
                            // Non-antibiotic fields are accepted as they are; with RIGHT, every
                            // antibiotic box is also accepted in field order.
                            if (DataEntryFields[Conversions.ToInteger(TheFieldPanel.Tag)].dbType != FieldTypes.Antibiotic || AntibioticDownRight == "RIGHT")
                            {
                                ifFound = true;
                            }
                            else if (SkipNonTestedAntibiotics == true)
                            {
                                if (AntibioticPanelsComboBox.SelectedIndex == 0)
                                {
                                    // we’re filling in a bookmark file, so skip to the next tested or second tested antibiotic							
                                    c = d - this.FirstAntibioticTextBoxNumber + 1;
                                    if (_dataEntryDrugPanels[CurrentPanelNumber, c] != 0)
                                    {
                                        // TextBox has entry										
                                        ifFound = true;
                                    }
                                }
                                else
                                {
                                    // skip to first antibiotic of next tested panel
                                    FindFirstAntibioticInPanelSequence(ref a1, ref ifFound, ref d, ref ifFoundPreviousTextBox);
                                }
                            }
                            else
                            {
                                // When neither RIGHT nor skipping applies, moving between
                                // antibiotic boxes only stops on a box whose Left matches the
                                // focused control, so focus stays in the same column. A
                                // non-antibiotic target, or a move from a non-antibiotic control,
                                // stops at once.
                                if (DataEntryFields[Conversions.ToInteger(TheFieldPanel.Tag)].dbType == FieldTypes.Antibiotic && DataEntryFields[Convert.ToInt32(ActiveControl.Tag)].dbType == FieldTypes.Antibiotic)
                                {
                                    if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(TheFieldPanel.Left, ActiveControl.Left, false)))
                                    {
                                        ifFound = true;
                                    }
                                }
                                else
                                    ifFound = true;
                            }
                        }
                    }

                    // Being back at the starting field after a full lap ends the loop, and that
                    // field is selected again.
                    if (d == saveTextBoxNumber)
                    {
                        // we have checked them all
                        ifFound = true;
                    }
                }

                else
                {
                    if (SkipNonTestedAntibiotics == true)
                    {
                        // i is the drug ID of the current box and a is its panel order in the
                        // current panel. The next box is the drug whose order is a + 1.
                        i = CurrentTextBoxNumber - this.FirstAntibioticTextBoxNumber + 1;
                        a = _dataEntryDrugPanels[CurrentPanelNumber, i];

                        for (int iAntibioticID = 1; iAntibioticID <= Information.UBound(DataEntryDrugs, 1); iAntibioticID++)
                        {
                            if (_dataEntryDrugPanels[CurrentPanelNumber, iAntibioticID] == Convert.ToInt32(Conversion.Int(a + 1)))
                            // we found the next antibiotic in the current panel
                            {
                                // Finding the drug with order a + 1 ends the scan even when its
                                // box is hidden or disabled. In that case, or when no drug has
                                // that order, the gap search below runs.
                                if (_antibioticTextBoxes[iAntibioticID - 1].Visible == false || _antibioticTextBoxes[iAntibioticID - 1].Enabled == false)
                                    break;
                                ifFoundTextBox = true;
                                LowestAntibioticNumber = iAntibioticID;
                                break;
                            }
                        }
                        if (!ifFoundTextBox)
                        {
                            // there are no further antibiotics in the selected panel
                            if (d < DataEntryFieldList.Count)
                            {
                                b = 0;
                                for (int iAntibioticID = 1; iAntibioticID <= Information.UBound(DataEntryDrugs, 1); iAntibioticID++)
                                {
                                    // find the closest following panel order for the selected panel
                                    if (_antibioticTextBoxes[iAntibioticID - 1].Visible == true && _antibioticTextBoxes[iAntibioticID - 1].Enabled == true)
                                    {
                                        // The gap search picks, among visible and enabled boxes,
                                        // the one with the smallest positive difference from a.
                                        // For example, with a = 3 and visible boxes carrying
                                        // orders 6 and 9, n is 3 and 6, so the drug with order 6
                                        // wins.
                                        n = _dataEntryDrugPanels[CurrentPanelNumber, iAntibioticID] - a;

                                        if (n > 0 && (n < b || b == 0))
                                        {
                                            b = n;
                                            b2 = iAntibioticID;
                                        }
                                    }
                                }
                                if (b != 0)
                                {
                                    ifFoundTextBox = true;
                                    LowestAntibioticNumber = b2;
                                    ifFoundPreviousTextBox = true;
                                    a1 = LowestAntibioticNumber;
                                }
                                else
                                {
                                    // No visible, enabled drug has a higher order, so focus leaves
                                    // the block for the field just after the last antibiotic
                                    // position, wrapping to 1 past the end.
                                    ifFoundTextBox = false;
                                    ifFoundPreviousTextBox = false;
                                    d = this.FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1);
                                    if (d > DataEntryFieldList.Count)
                                        d = 1;
                                }
                                ifFound = true;
                            }
                            else
                            {
                                // When d is already the last field position, ifFound stays false,
                                // so the loop runs again from the field after the antibiotic
                                // block, or from field 1.
                                ifFoundTextBox = false;
                                ifFoundPreviousTextBox = false;
                                d = this.FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1);
                                if (d > DataEntryFieldList.Count)
                                    d = 1;
                            }
                        }
                        else
                        {
                            ifFoundPreviousTextBox = true;
                            a1 = LowestAntibioticNumber;
                            ifFound = true;
                        }
                    }
                    else
                    {
                        if (d < DataEntryFieldList.Count)
                            d += 1;
                        else
                            d = 1;
                        // Without skipping, movement follows _drugNumberInPanelSequence for the
                        // current drug's TestMethod. RIGHT steps one place in that sequence and
                        // the other direction steps four places.
                        i = CurrentTextBoxNumber - this.FirstAntibioticTextBoxNumber + 1;
                        a1 = 0;
                        if (AntibioticDownRight == "RIGHT")
                            n1 = 1;
                        else
                            n1 = 4;
                        // The loop finds the current drug's place ix in the sequence and takes the
                        // drug n1 places further on. For example, drug 7 at place 5 moving down
                        // takes the drug at place 9. Stepping past UBound, landing on a 0 entry,
                        // or not finding the drug in places 1 to UBound - 1 all leave no next
                        // drug.
                        for (int ix = 1; ix <= Information.UBound(DataEntryDrugs, 1) - 1; ix++)
                        {
                            if (_drugNumberInPanelSequence[(int)DataEntryDrugs[i].TestMethod, ix] == i)
                            // found current entry number
                            {
                                if (ix + n1 <= Information.UBound(DataEntryDrugs, 1))
                                {
                                    a1 = _drugNumberInPanelSequence[(int)DataEntryDrugs[i].TestMethod, ix + n1];
                                    ifFoundPreviousTextBox = a1 > 0;
                                    break;
                                }

                                else
                                {
                                    a1 = 0;
                                    break;
                                }
                            }
                        }
                        // With no next drug in the sequence, focus leaves the block for the field
                        // after the last antibiotic position.
                        if (a1 == 0)
                        {
                            // we reached the end
                            d = FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1);
                            if (d > DataEntryFieldList.Count)
                                d = 1;
                            ifFoundPreviousTextBox = false;
                        }
                        ifFound = true;
                    }
                }
            }
            while (!ifFound);

            // a1 is a 1-based drug ID, hence the -1 when indexing _antibioticTextBoxes.
            if (ifFoundPreviousTextBox)
            {
                // found (empty) antibiotic textbox in current panel
                _antibioticTextBoxes[a1 - 1].Select();
            }
            else
            {
                // need to change panel
                DataEntryFieldList[d].Select();
            }

            this.AdjustDataEntryPosition();

            return;
        }
        /// <summary>
        /// Picks the antibiotic box to focus when entering the block going forward: the visible,
        /// enabled drug with the smallest positive panel order in CurrentPanelNumber. If no such
        /// drug exists, it falls back to the first visible, enabled drug by ID. On success it sets
        /// theAntibioticNumber to that drug ID and both flags to true. Otherwise it only moves
        /// theNextTextBoxNumber on by one field, wrapping to 1, and leaves the flags untouched.
        /// </summary>
        private void FindFirstAntibioticInPanelSequence(ref int theAntibioticNumber, ref bool ifFoundTextBox,
            ref int theNextTextBoxNumber, ref bool ifSetFocusToAntibioticBox)
        {
            int b;     // lowest panel order number for any antibiotics in the current panel
            int a = 0;   // counter to hold the first drug for the selected panel which has an entry in the panels database file.
            // Used as a 0/1 flag that becomes 1 once some antibiotic box has been chosen.
            var anAllowNonAntibioticPanels = Convert.ToInt32(false);
            b = Information.UBound(DataEntryDrugs, 1);  // b is initialized to the largest valid panel order number
            // Only orders above 0 and below the starting value of b compete, and order 1 cannot be
            // beaten, so the scan stops there. For example, orders [0, 4, 2, 0, 3] for drugs 1 to
            // 5, all shown, give a = 3.
            for (int iAntibioticID = 1; iAntibioticID <= Information.UBound(DataEntryDrugs, 1); iAntibioticID++)
            {
                if (_dataEntryDrugPanels[CurrentPanelNumber, iAntibioticID] < b && _dataEntryDrugPanels[CurrentPanelNumber, iAntibioticID] > 0 && _antibioticTextBoxes[iAntibioticID - 1].Visible && _antibioticTextBoxes[iAntibioticID - 1].Enabled)
                {
                    a = iAntibioticID;
                    b = _dataEntryDrugPanels[CurrentPanelNumber, iAntibioticID];
                    if (b == 1)
                        break;
                }
            }
            if (a == 0)
            {
                // When the panel has no usable ordered drug, the lowest-ID box that is visible and
                // enabled is taken.
                for (int iAntibioticID = 1; iAntibioticID <= Information.UBound(DataEntryDrugs, 1); iAntibioticID++)
                {
                    if (_antibioticTextBoxes[iAntibioticID - 1].Visible && _antibioticTextBoxes[iAntibioticID - 1].Enabled)
                    {
                        a = iAntibioticID;
                        anAllowNonAntibioticPanels = Convert.ToInt32(true);
                        break;
                    }
                }
            }
            else
            {
                anAllowNonAntibioticPanels = Convert.ToInt32(true);
            }
            // This branch is reached only when no antibiotic box is both visible and enabled.
            if (anAllowNonAntibioticPanels == Convert.ToInt32(false))
            {
                // not available for this panel, so move on to next box
                if (theNextTextBoxNumber < DataEntryFieldList.Count)
                {
                    theNextTextBoxNumber += 1;
                }
                else
                {
                    theNextTextBoxNumber = 1;
                }
            }
            else
            {
                // this antibiotic has the lowest information database panel order number for the selected panel, so enable and set focus to it
                ifSetFocusToAntibioticBox = true;
                theAntibioticNumber = a;
                ifFoundTextBox = true;
            }
        }

        // moves up to previous antibiotic in panel, then down
        private void TextBoxMoveUpOrLeft(string AntibioticUpLeft)
        {
            // Walks field positions backwards from CurrentTextBoxNumber, wrapping from 1 to
            // DataEntryFieldList.Count. LowestAntibioticNumber is the 1-based drug ID to focus
            // when ifSetFocusToAntibioticBox ends up true.
            int TheFieldNumber = CurrentTextBoxNumber;
            int saveTextBoxNumber = TheFieldNumber;
            bool ifFound = false;
            bool ifSetFocusToAntibioticBox = false;
            int LowestAntibioticNumber = 0;
            // The loop ends when ifFound is set or TheFieldNumber is back at its starting value.
            // An antibiotic branch that leaves TheFieldNumber unchanged therefore ends after one
            // pass.
            do
            {
                var ThisFieldNumber = Convert.ToInt32(Conversions.ToInteger(DataEntryFieldList[TheFieldNumber].Tag));
                if (DataEntryFields[ThisFieldNumber].dbType != FieldTypes.Antibiotic)
                {
                    ifFound = false;
                    // Moving back from the field just after the antibiotic block enters the block
                    // at its last antibiotic.
                    if (TheFieldNumber == FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1))
                    {
                        GetLastVisibleAntibiotic(ref LowestAntibioticNumber, ref ifFound, ref ifSetFocusToAntibioticBox);
                    }
                    else
                    {
                        if (TheFieldNumber > 1)
                        {
                            TheFieldNumber -= 1;
                        }
                        else
                        {
                            // Wrapping from the first field goes to the last one; if that last
                            // field is an antibiotic, the last visible antibiotic is chosen.
                            TheFieldNumber = DataEntryFieldList.Count;
                            if (DataEntryFields[Convert.ToInt32(DataEntryFieldList[TheFieldNumber].Tag)].dbType == FieldTypes.Antibiotic)
                                GetLastVisibleAntibiotic(ref LowestAntibioticNumber, ref ifFound, ref ifSetFocusToAntibioticBox);
                        }
                        var thisFieldNumberPanel = DataEntryFieldList[TheFieldNumber];
                        if (Conversions.ToBoolean(thisFieldNumberPanel.Visible && thisFieldNumberPanel.Enabled))
                        {
                            // A non-antibiotic field is accepted, and so is any field when moving
                            // LEFT. An antibiotic target still goes through
                            // GetLastVisibleAntibiotic, so focus lands on the block's last
                            // antibiotic.
                            if (DataEntryFields[Conversions.ToInteger(thisFieldNumberPanel.Tag)].dbType != FieldTypes.Antibiotic || AntibioticUpLeft == "LEFT")
                            {
                                if (DataEntryFields[Convert.ToInt32(DataEntryFieldList[TheFieldNumber].Tag)].dbType == FieldTypes.Antibiotic)
                                    GetLastVisibleAntibiotic(ref LowestAntibioticNumber, ref ifFound, ref ifSetFocusToAntibioticBox);
                                ifFound = true;
                            }
                            else
                            {
                                // The same-column rule applies here as in the forward move:
                                // between antibiotic boxes, only one with the same Left as the
                                // focused control is accepted. Otherwise the last visible
                                // antibiotic is taken.
                                if (DataEntryFields[Conversions.ToInteger(thisFieldNumberPanel.Tag)].dbType == FieldTypes.Antibiotic && DataEntryFields[Convert.ToInt32(ActiveControl.Tag)].dbType == FieldTypes.Antibiotic)
                                {
                                    if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(thisFieldNumberPanel.Left, ActiveControl.Left, false)))
                                    {
                                        ifFound = true;
                                    }
                                }
                                else
                                {
                                    GetLastVisibleAntibiotic(ref LowestAntibioticNumber, ref ifFound, ref ifSetFocusToAntibioticBox);
                                    ifFound = true;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // From inside the antibiotic block, GetPreviousAntibioticNumber works out the
                    // previous drug and may update the drug ID, the field position and the focus
                    // flag.
                    if (AntibioticUpLeft == "LEFT")
                    {
                        GetPreviousAntibioticNumber(AntibioticUpLeft, ref LowestAntibioticNumber, ref TheFieldNumber, ref ifSetFocusToAntibioticBox);
                    }
                    else
                    {
                        // the arrow key activated is down
                        var thisFieldNumberPanel = DataEntryFieldList[TheFieldNumber];
                        if (Conversions.ToBoolean(thisFieldNumberPanel.Visible && thisFieldNumberPanel.Enabled))
                        {
                            if (DataEntryFields[Conversions.ToInteger(thisFieldNumberPanel.Tag)].dbType == FieldTypes.Antibiotic && DataEntryFields[Convert.ToInt32(ActiveControl.Tag)].dbType == FieldTypes.Antibiotic)
                            {
                                // FieldTextBoxNumber converts the field's index to its text box
                                // number, and from that to a drug ID; a text box number of
                                // FirstAntibioticTextBoxNumber + 4 gives drug 5.
                                LowestAntibioticNumber = FieldTextBoxNumber[Convert.ToInt32(Math.Round(Conversion.Val(DataEntryFieldList[TheFieldNumber].Tag)))] - this.FirstAntibioticTextBoxNumber + 1;
                                GetPreviousAntibioticNumber(AntibioticUpLeft, ref LowestAntibioticNumber, ref TheFieldNumber, ref ifSetFocusToAntibioticBox);
                            }
                            else
                            {
                                // Focus goes to the field at TheFieldNumber instead of an
                                // antibiotic box.
                                ifSetFocusToAntibioticBox = false;
                                ifFound = true;
                            }
                        }
                        else
                        {
                            // If the box is hidden or disabled, the code falls back to the last
                            // visible antibiotic, which also ends the loop.
                            GetLastVisibleAntibiotic(ref LowestAntibioticNumber, ref ifFound, ref ifSetFocusToAntibioticBox);
                        }
                    }
                }
            }
            while (!ifFound && TheFieldNumber != saveTextBoxNumber);

            // LowestAntibioticNumber is 1-based, hence the -1.
            if (ifSetFocusToAntibioticBox)
            {
                // found (empty) antibiotic textbox in current panel
                _antibioticTextBoxes[LowestAntibioticNumber - 1].Select();
            }
            else
            {
                // need to change panel
                DataEntryFieldList[TheFieldNumber].Select();
            }

            this.AdjustDataEntryPosition();

            return;
        }
        /// <summary>
        /// Finds the antibiotic box to focus when entering the block going backward. Only Visible
        /// is checked here, not Enabled. If no antibiotic box is visible, theAntibioticNumber and
        /// ifSetFocusToAntibioticBox keep the values the caller passed in.
        /// </summary>
        private void GetLastVisibleAntibiotic(ref int theAntibioticNumber, ref bool ifFoundTextBox, ref bool ifSetFocusToAntibioticBox)
        {
            int LowestPanelOrderNumber;      // highest panel order number found for any antibiotics in the current panel
            int LowestAntibioticNumber = 0;  // counter to hold the last antibiotic for the selected panel which has an entry in the panels database file.
            LowestPanelOrderNumber = 0;
            // For panel 0, the highest-ID visible drug is taken; its panel order only decides
            // whether the fallback below runs, and either way the result is that same drug.
            if (this.CurrentPanelNumber == 0)
            {
                // all drugs
                for (int iAntibioticID = Information.UBound(DataEntryDrugs, 1); iAntibioticID >= 1; iAntibioticID += -1)
                {
                    if (_antibioticTextBoxes[iAntibioticID - 1].Visible)
                    {
                        LowestPanelOrderNumber = _dataEntryDrugPanels[CurrentPanelNumber, iAntibioticID];
                        LowestAntibioticNumber = iAntibioticID;
                        break;
                    }
                }
            }
            else
            {
                // For other panels, the visible drug with the highest panel order is taken,
                // scanning from the highest ID. Order UBound cannot be beaten, so the scan stops
                // there. For example, orders [2, 0, 5, 1] for drugs 1 to 4, all shown, give drug
                // 3.
                for (int iAntibioticID = Information.UBound(DataEntryDrugs, 1); iAntibioticID >= 1; iAntibioticID += -1)
                {
                    if (_dataEntryDrugPanels[CurrentPanelNumber, iAntibioticID] > LowestPanelOrderNumber && _antibioticTextBoxes[iAntibioticID - 1].Visible)
                    {
                        LowestPanelOrderNumber = _dataEntryDrugPanels[CurrentPanelNumber, iAntibioticID];
                        LowestAntibioticNumber = iAntibioticID;
                        if (LowestPanelOrderNumber == Information.UBound(DataEntryDrugs, 1))
                            break;
                    }
                }
            }
            // This branch runs when no visible drug has a positive order. From here on,
            // LowestPanelOrderNumber is reused to hold the highest visible drug ID.
            if (LowestPanelOrderNumber == 0)
            {
                // use the last visible antibiotic (if any)
                if (Information.UBound(DataEntryDrugs, 1) > 0)
                {
                    for (int iAntibioticID = Information.UBound(DataEntryDrugs, 1); iAntibioticID >= 1; iAntibioticID += -1)
                    {
                        if (this._antibioticTextBoxes[iAntibioticID - 1].Visible)
                        {
                            LowestPanelOrderNumber = iAntibioticID;
                            break;
                        }
                    }
                    if (LowestPanelOrderNumber > 0)
                    {
                        theAntibioticNumber = LowestPanelOrderNumber;
                        ifSetFocusToAntibioticBox = true;
                    }
                }
            }
            else
            {
                // this antibiotic has the last information database panel order number for the selected panel, so enable and set focus to it
                theAntibioticNumber = LowestAntibioticNumber;
                ifSetFocusToAntibioticBox = true;
            }
            // The flag is set even when nothing was chosen, so callers stop their search loops.
            ifFoundTextBox = true;

            return;
        }
    }
}
