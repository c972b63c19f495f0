/*
 * Sets the lab up as an animal lab for this module and adds the module's data fields that the lab
 * does not already have. It then walks a fixed list of antibiotic codes, adding each one as a disk
 * test drug unless an equal complete drug code already exists, and flags the drug on up to four
 * panel rows. The work is done on copies of the shared drug and panel arrays, which are sized for
 * the worst case. Those copies are then trimmed to the final drug count and written back to the
 * globals, together with a widened profile table. The shared field, drug and panel arrays are
 * 1-based, with slot 0 unused. After the write-back it refreshes drug information, takes the lab's
 * breakpoint reference and default test method from drug 1, and updates breakpoints.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using static CALNEVIO.Globals;
using TorroTec;
using static CALNEVIO.modConfigurationRoutines;
using static CALNEVIO.modDatabaseTools;

namespace CALNEVIO.CaldaTix
{
    /// <summary>
    /// Holds the setup routine for this module and the two code lists it draws from.
    /// </summary>
    public class Library
    {
        /// <summary>
        /// Always returns true, since no path returns false and nothing catches exceptions from the
        /// calls it makes. It changes shared state (Laboratory flags, s_labDataFields, s_labDrugs,
        /// the panel arrays and s_profileDrugs), so callers should expect lab state to change even
        /// when no new field or drug is added.
        /// </summary>
        public static bool CreateUpdateLabCaldaTix()
        {
            // Marks the lab as an animal lab and clears the other three lab types before any
            // fields or drugs are added.
            Laboratory.HumanLab = false;
            Laboratory.AnimalLab = true;
            Laboratory.FoodLab = false;
            Laboratory.EnvironmentalLab = false;

            // Add DataFields
            DataField[] VNFieldArray = new DataField[1];
            String ModuleName = DataFieldModules.CaldaTix;
            // ReadModuleFields fills VNFieldArray by reference with this module's fields; when it
            // returns false no fields are added, and the drug setup below still runs.
            if (ReadModuleFields(s_dataFieldsTable, ModuleName, ref VNFieldArray, false))
            {
                // Starts at 1 because slot 0 of the field arrays is unused.
                for (Int32 i = 1; i < VNFieldArray.Length; i++)
                {
                    var vietNamField = VNFieldArray[i];
                    // A field is skipped when its dbName equals an existing lab field's name once
                    // both are uppercased, so names that differ only in case count as duplicates;
                    // Skip(1) leaves out the unused slot 0.
                    if (s_labDataFields.Skip(1).Any(existingField => (existingField.dbName.ToUpperInvariant() ?? "") == (vietNamField.dbName.ToUpperInvariant() ?? "")))
                        continue;

                    // The count doubles as the last index: with 12 fields the count becomes 13,
                    // and the array is resized to length 14 so that slot 13 can hold the new
                    // field.
                    s_numLabDataFieldsWithoutAbx++;
                    Array.Resize(ref s_labDataFields, s_numLabDataFieldsWithoutAbx + 1);
                    s_labDataFields[s_numLabDataFieldsWithoutAbx] = vietNamField;
                    // DefineDataField is handed the new count, the whole field array and each
                    // member of the new field by reference.
                    DefineDataField(ref s_numLabDataFieldsWithoutAbx,
                                    ref s_labDataFields,
                                    ref vietNamField.dbName,
                                    ref vietNamField.dbLength,
                                    ref vietNamField.dbType,
                                    ref vietNamField.Description,
                                    ref vietNamField.Category,
                                    ref vietNamField.CodeList.DictListType,
                                    ref vietNamField.CodeList.DictFilePath,
                                    ref vietNamField.CodeList.DictFileName,
                                    ref vietNamField.CodeList.DictFieldNameCalnevioCode,
                                    ref vietNamField.CodeList.DictFieldNameDescription,
                                    ref vietNamField.Human,
                                    ref vietNamField.Animal,
                                    ref vietNamField.Food,
                                    ref vietNamField.Environment,
                                    ref vietNamField.IsolateListing);
                }
            }

            // Resize label drug arrays
            Drug[] addlDrugArray = s_labDrugs.ToArray();
            // ToArray gave a separate array, so s_labDrugs stays untouched until the write-back
            // near the end. drugNum starts as the index of the last existing drug: with 10 drugs
            // in a length-11 array it is 10.
            Int32 drugNum = addlDrugArray.Length - 1;
            // Worst-case size if every listed code turns out to be new: 10 existing plus 59 listed
            // gives 69, so the array length becomes 70.
            Int32 arrayMaxDimension = drugNum + CaldaTixDrugList.Count;
            Array.Resize(ref addlDrugArray, arrayMaxDimension + 1);
            // These panel arrays start with the panel flags already on the lab's existing drugs.
            Int32[,] addlDrugPanels = new Int32[s_numPanels + 1, arrayMaxDimension + 1];
            // Both panel arrays have one row per panel plus the unused row 0, and one column per
            // possible drug including slot 0.
            Int32[,] addlDrugPanelsSelective = new Int32[s_numPanels + 1, arrayMaxDimension + 1];
            CopyPanelRows(s_drugPanels, addlDrugPanels);
            CopyPanelRows(s_drugPanelsSelective, addlDrugPanelsSelective);

            // Resize s_antibiotics drug arrays
            using (DataView dv = new DataView(s_antibioticsTable))
            {
                // Holds the slot found by the duplicate search below; it is read only when that
                // search finds a match, so its value from an earlier iteration is never used for a
                // new drug.
                Int32 drugIndex = 0;
                // Codes are handled in list order, so new drugs are appended after the lab's
                // existing ones in the same order as CaldaTixDrugList.
                foreach (String VN_antibioticCode in CaldaTixDrugList)
                {
                    // Set panel defaults
                    Boolean IsAnimalDryDiff = false;
                    // All four panel flags default to false. A listed code with no case in the
                    // switch, such as APR or KAN, or SDM whose case sets nothing, is still added
                    // as a drug but has no panel row flagged.
                    Boolean IsAnimalComDiff = false;
                    Boolean IsAnimalCompatMIC = false;
                    Boolean IsAnimalSelMIC = false;
                    // Each case turns on the panels that code belongs to; for example GEN sets all
                    // four flags, while NEO sets only IsAnimalComDiff.
                    switch (VN_antibioticCode ?? "")
                    {
                        case "AMK":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "GEN":
                            IsAnimalDryDiff = true;
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "NEO":
                            IsAnimalComDiff = true;
                            break;
                        case "STR":
                            IsAnimalDryDiff = true;
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "CTX":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "TIO":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "CAZ":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "CRO":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "FEP":
                            IsAnimalComDiff = true;
                            break;
                        case "ETP":
                            IsAnimalCompatMIC = true;
                            break;
                        case "IPM":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "MEM":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "SMX":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "SXT":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "TET":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "TMP":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "SUP":
                            IsAnimalComDiff = true;
                            break;
                        case "VAN":
                            IsAnimalDryDiff = true;
                            break;
                        case "CLI":
                            IsAnimalSelMIC = true;
                            break;
                        case "AZM":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "ERY":
                            IsAnimalSelMIC = true;
                            IsAnimalDryDiff = true;
                            break;
                        case "TLT":
                            IsAnimalSelMIC = true;
                            break;
                        case "TYL":
                            IsAnimalComDiff = true;
                            break;
                        case "AMP":
                            IsAnimalDryDiff = true;
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "PEN":
                            IsAnimalDryDiff = true;
                            break;
                        case "CHL":
                            IsAnimalDryDiff = true;
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "FLR":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "THI":
                            IsAnimalComDiff = true;
                            break;
                        case "COL":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "NAL":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "CIP":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "ENR":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "NOR":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "DOX":
                            IsAnimalDryDiff = true;
                            IsAnimalComDiff = true;
                            break;
                        case "OXY":
                            IsAnimalComDiff = true;
                            break;
                        case "TCY":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            IsAnimalSelMIC = true;
                            break;
                        case "TGC":
                            IsAnimalComDiff = true;
                            IsAnimalCompatMIC = true;
                            break;
                        case "NIT":
                            IsAnimalDryDiff = true;
                            break;
                        case "SDM":
                            break;
                    }
                    // Every code defaults to CLSI; only the codes in EUCAST_OnlyDrugs, CFR and
                    // TGC, switch to EUCAST.
                    var drugGuideline = "CLSI";

                    // If the VN abx code is EUCAST only, set the guideline to EUCAST and use those panels
                    if (EUCAST_OnlyDrugs.Contains(VN_antibioticCode))
                        drugGuideline = "EUCAST";

                    // The potency stays empty when neither lookup below finds a matching row in
                    // s_antibioticsTable.
                    var diskPotency = String.Empty;
                    // Selects rows for this code whose guideline column equals 1. The code is
                    // escaped so that quote characters cannot break the filter expression, and
                    // when several rows match, the first in view order supplies POTENCY.
                    dv.RowFilter = $"[CALNEVIO_ABX_CODE] = '{VN_antibioticCode.EscapeRowFilterTerm()}' AND [{drugGuideline}] = 1";
                    if (dv.Count >= 1)
                        diskPotency = dv[0]["POTENCY"].NullSafeString();
                    else if (drugGuideline != "CLSI")
                    {
                        // Use the CLSI methods, but switch the EUCAST information with CLSI
                        dv.RowFilter = $"[CALNEVIO_ABX_CODE] = '{VN_antibioticCode.EscapeRowFilterTerm()}' AND [CLSI] = 1";
                        // This fallback runs only for EUCAST drugs. The potency comes from the
                        // CLSI row while drugGuideline stays EUCAST, so a TGC with no EUCAST row
                        // is added as an EUCAST drug carrying a CLSI potency.
                        if (dv.Count >= 1)
                            diskPotency = dv[0]["POTENCY"].NullSafeString();
                    }

                    Boolean sortInputField = true;
                    // This complete code is the search key. It is compared only against
                    // s_labDrugs, not against drugs added earlier in this loop.
                    var sAddlDrugCodeComplete = MakeDrugCodeComplete(VN_antibioticCode, drugGuideline, Drug.TestCodes.NCCLS_Disk, diskPotency, sortInputField);
                    // Check for duplication of antibiotic listing and data fields
                    Boolean addlDrugCodes_Exists = false;
                    // UBound gives the last index, so with 10 drugs in a length-11 array the scan
                    // covers 1 through 10 and skips the unused slot 0.
                    for (Int32 x = 1, loopTo = (Int32)Information.UBound(s_labDrugs, 1); x <= loopTo; x++)
                    {
                        // A null on either side compares as an empty string; otherwise the match
                        // is exact and case-sensitive.
                        if ((sAddlDrugCodeComplete ?? "") == (s_labDrugs[x].DrugCodeComplete ?? ""))
                        {
                            addlDrugCodes_Exists = true;
                            drugIndex = x;
                            break;
                        }
                    }

                    Int32 index;
                    // A new drug takes the next free slot in the working array. An existing match
                    // reuses that drug's slot, so only its panel flags change.
                    if (addlDrugCodes_Exists == false)
                    {
                        // drug doesn't exist -- add new drug
                        drugNum += 1;
                        // index can reach at most arrayMaxDimension, which the earlier resize
                        // reserved.
                        index = drugNum;
                        addlDrugArray[index].DrugCode = VN_antibioticCode;
                        addlDrugArray[index].DiskPotency = diskPotency;
                        addlDrugArray[index].DrugGuideline = drugGuideline;
                        addlDrugArray[index].TestMethod = Drug.TestCodes.NCCLS_Disk;

                        Boolean sortDefinition = true;
                        // Rebuilt from the stored members, using the same inputs and the same true
                        // flag as the search key above.
                        addlDrugArray[index].DrugCodeComplete = MakeDrugCodeComplete(addlDrugArray[index].DrugCode, 
                                                                                     addlDrugArray[index].DrugGuideline,
                                                                                     addlDrugArray[index].TestMethod,
                                                                                     addlDrugArray[index].DiskPotency,
                                                                                     sortDefinition);
                    }
                    else
                    {
                        // drug exists -- reference it
                        index = drugIndex;
                    }

                    // add appropriate test panels for selected drugs
                    if (IsAnimalDryDiff)
                        addlDrugPanels[5, index] = -1;

                    // Panel cells are only ever set to -1 here and never cleared, so flags already
                    // on an existing drug survive. Rows 5, 7, 9 and 14 are the rows this code ties
                    // to the four flags.
                    if (IsAnimalComDiff)
                        addlDrugPanels[7, index] = -1;

                    if (IsAnimalCompatMIC)
                        addlDrugPanels[9, index] = -1;

                    // Only addlDrugPanels is written in this loop; addlDrugPanelsSelective keeps
                    // exactly the values copied in at the start.
                    if (IsAnimalSelMIC)
                        addlDrugPanels[14, index] = -1;
                }
            }

            // Resize s_labDrugs arrays to finalized dimension:
            Array.Resize(ref addlDrugArray, drugNum + 1);

            // Reshapes the panel array to 21 rows and drugNum + 1 columns. A 2-D array is stored
            // row by row, so row i starts at i times the column count, and Array.Copy with those
            // offsets moves one row at a time. Example: 70 worst-case columns and a final drugNum
            // of 40 give min(70, 41) = 41 values copied per row, and the unused tail columns are
            // dropped.
            Int32[,] holdDrugPanels = addlDrugPanels;
            addlDrugPanels = new Int32[21, drugNum + 1];  // NOTE these are the number of drug panels in addlDrugPanels
            if (holdDrugPanels is object)
            {
                // Length divided by the column count gives the old array's row count, so the loop
                // runs once per old row.
                for (Int32 i = 0, loopTo2 = holdDrugPanels.Length / holdDrugPanels.GetLength(1) - 1; i <= loopTo2; i++)
                    Array.Copy(holdDrugPanels, i * holdDrugPanels.GetLength(1), addlDrugPanels, i * addlDrugPanels.GetLength(1), Math.Min(holdDrugPanels.GetLength(1), addlDrugPanels.GetLength(1)));
            }
            // Applies the same row-by-row reshape to the selective panels.
            Int32[,] holdDrugPanelsSelective = addlDrugPanelsSelective;
            addlDrugPanelsSelective = new Int32[21, drugNum + 1]; // NOTE these are the number of drug panels in addlDrugPanelsSelective
            if (holdDrugPanelsSelective is object)
            {
                for (Int32 i = 0, loopTo3 = holdDrugPanelsSelective.Length / holdDrugPanelsSelective.GetLength(1) - 1; i <= loopTo3; i++)
                    Array.Copy(holdDrugPanelsSelective, i * holdDrugPanelsSelective.GetLength(1), addlDrugPanelsSelective, i * addlDrugPanelsSelective.GetLength(1), Math.Min(holdDrugPanelsSelective.GetLength(1), addlDrugPanelsSelective.GetLength(1)));
            }


            // s_labDrugs gets its own copy of the trimmed array. Each panel global gets a new
            // array of the final shape, filled by one flat copy of all its elements, which keeps
            // rows aligned because source and target have the same shape.
            s_labDrugs = addlDrugArray.ToArray();
            s_drugPanels = new Int32[addlDrugPanels.GetLength(0), addlDrugPanels.GetLength(1)];
            Array.Copy(addlDrugPanels, s_drugPanels, addlDrugPanels.Length);
            s_drugPanelsSelective = new Int32[addlDrugPanelsSelective.GetLength(0), addlDrugPanelsSelective.GetLength(1)];
            Array.Copy(addlDrugPanelsSelective, s_drugPanelsSelective, addlDrugPanelsSelective.Length);

            // The profile table is rebuilt with 31 rows and one column per drug. Existing values
            // are kept row by row, and new drug columns start at 0; if s_profileDrugs was null it
            // becomes a table of zeros.
            Int32[,] holdProfileDrugs = s_profileDrugs;
            s_profileDrugs = new Int32[31, drugNum + 1];
            if (holdProfileDrugs is object)
            {
                for (Int32 i = 0, loopTo4 = holdProfileDrugs.Length / holdProfileDrugs.GetLength(1) - 1; i <= loopTo4; i++)
                    Array.Copy(holdProfileDrugs, i * holdProfileDrugs.GetLength(1), s_profileDrugs, i * s_profileDrugs.GetLength(1), Math.Min(holdProfileDrugs.GetLength(1), s_profileDrugs.GetLength(1)));
            }

            // Runs on the written-back global array, after every panel and profile array already
            // matches the final drug count.
            GetDrugInformation(ref s_labDrugs);

            // With at least one drug, the breakpoint reference and default test method come from
            // drug 1, which is the lab's first existing drug when it had one, not necessarily a
            // drug added here. With no drugs the reference falls back to CLSI and the test method
            // is left unchanged.
            if (Information.UBound(s_labDrugs, 1) >= 1)
            {
                Laboratory.BreakpointReference = s_labDrugs[1].DrugGuideline;
                Laboratory.DefaultTestMethod = (Int32)s_labDrugs[1].TestMethod;
            }
            else
                Laboratory.BreakpointReference = "CLSI";

            // Called last, once the drug list and the lab's breakpoint reference are final.
            UpdateBreakpoints();

            return true;
        }

        // NOTE:  drugs are sorted in order of when they were added to the List.
        static private List<String> CaldaTixDrugList { get; set; } = new List<string>(59) { "AMK", 
                                                                                                        "APR", 
                                                                                                        "GEN",
                                                                                                        "KAN", 
                                                                                                        "NEO", 
                                                                                                        "STR", 
                                                                                                        "RIF", 
                                                                                                        "CFR", 
                                                                                                        "CXM", 
                                                                                                        "CTX", 
                                                                                                        "TIO", 
                                                                                                        "CAZ", 
                                                                                                        "CRO", 
                                                                                                        "FEP", 
                                                                                                        "CEQ", 
                                                                                                        "ETP", 
                                                                                                        "IPM", 
                                                                                                        "MEM", 
                                                                                                        "SMX", 
                                                                                                        "SXT", 
                                                                                                        "TET", 
                                                                                                        "TMP", 
                                                                                                        "SUP", 
                                                                                                        "VAN", 
                                                                                                        "CLI", 
                                                                                                        "LIN", 
                                                                                                        "AZM", 
                                                                                                        "ERY", 
                                                                                                        "SPT", 
                                                                                                        "SPI", 
                                                                                                        "TLT",
                                                                                                        "TIP", 
                                                                                                        "TIL", 
                                                                                                        "TOB", 
                                                                                                        "TUL", 
                                                                                                        "TYL", 
                                                                                                        "AMC", 
                                                                                                        "AMP", 
                                                                                                        "PEN", 
                                                                                                        "CHL", 
                                                                                                        "FLR", 
                                                                                                        "THI", 
                                                                                                        "TIA", 
                                                                                                        "BAC", 
                                                                                                        "COL", 
                                                                                                        "NAL", 
                                                                                                        "CIP", 
                                                                                                        "DAN", 
                                                                                                        "ENR", 
                                                                                                        "MAR", 
                                                                                                        "NOR", 
                                                                                                        "CTE", 
                                                                                                        "DOX", 
                                                                                                        "MNO", 
                                                                                                        "OXY", 
                                                                                                        "TCY", 
                                                                                                        "TGC", 
                                                                                                        "NIT", 
                                                                                                        "SDM" };

        // This is created to force the use of EUCAST panels for modern drugs
        static private HashSet<String> EUCAST_OnlyDrugs { get; set; } = new HashSet<String>() { "CFR", "TGC" };
    }
}
