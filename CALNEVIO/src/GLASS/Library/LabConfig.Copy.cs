/*
 * Builds or refreshes the laboratory setup held in shared Globals state, after a configuration
 * dialog sets whether the lab works in GLASS mode. When creating, it picks a guideline, then fills
 * the drug list and the panel matrix from a fixed table of 31 antibiotic codes and finishes the
 * breakpoint and profile setup. When updating, it only checks for the date-of-admission field and
 * asks the user to confirm. In both cases GLASS mode then adds any missing GLASS data fields to
 * the lab field list. It returns false when the user backs out and true otherwise.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace CALNEVIO.GLASS.Library
{
    internal class LabConfig
    {
        /// <summary>
        /// The updateGlassLab flag selects the branch: true checks and confirms an update of the
        /// current lab, false builds a new lab configuration from defaults. parentForm owns the
        /// modal dialogs and shows the wait cursor.
        /// </summary>
        public static bool CreateUpdateLabGlass(Form parentForm, bool updateGlassLab)
        {
            // Stays false on every early return: the lab is already up to date, the user answers
            // No, or no guideline is chosen. It becomes true only at the end.
            var retVal = false;

            var numRecs = 0;
            var labDrugCount = 0;
            string GLASSAbx = string.Empty;
            string potency = string.Empty;
            string abxCode = string.Empty;
            TorroTec.DataField[] newDataField = Array.Empty<TorroTec.DataField>();
            bool alreadyThere;
            TorroTec.DataField addDataField = default(TorroTec.DataField);
            bool update2016 = false;
            // These three lab properties are read here and written back after the create steps, so
            // whatever those steps do to them is undone. lName holds the lab code and lCode the
            // lab name, and each goes back to the property it came from.
            string cCode = Globals.Laboratory.CountryCode;
            string lName = Globals.Laboratory.LaboratoryCode;
            string lCode = Globals.Laboratory.LaboratoryName;

            using (var f = new GlassConfigurationDialog())
            {

                // GlassMode is taken from the dialog before either branch runs, because the create
                // defaults and the GLASS field step further down both read it.
                TorroTec.FormHelper.ShowModalChild(parentForm, f, false, FormStartPosition.CenterParent);
                Globals.Laboratory.GlassMode = f.GlassMode;
            }


            if (updateGlassLab)
            {
                string whichDataFields = "2016";
                string Msg = Globals.Laboratory.LaboratoryName + "\r\r";

                Msg += TorroTec.TorroTec_Resources.Resources.DoYouWantToUpdateThisLaboratoryWithTheMostRecentDataFieldsAndCodes + "\r\r";

                if (whichDataFields == "2016")
                {
                    // Field arrays here are 1-based: index 0 is skipped and the loop runs up to
                    // the upper bound.
                    var last = Globals.s_labDataFields.GetUpperBound(0);
                    for (var n = 1; n <= last; n++)
                    {
                        // Null names count as empty strings on both sides, so a null dbName
                        // matches only a null or empty constant.
                        if ((Globals.s_labDataFields[n].dbName ?? "") == (TorroTec.CommonFields.Location.DateOfAdmission ?? ""))
                            update2016 = true;
                    }
                    //once laboratories are updated to have the date of admission
                    //test for its presence and if present do not execute the subsequent statements
                    //as the lab file would be up to date and hence should not be
                    //taken through the complete lab update process

                    if (update2016)
                    {
                        // If the date-of-admission field exists, the message is rebuilt from
                        // scratch, shown, and the method returns false without changing any
                        // fields.
                        Msg = Globals.Laboratory.LaboratoryName + "\r\r";
                        Msg += TorroTec.TorroTec_Resources.Resources.YourLaboratoryIsUpToDate + "\r";
                        Msg += TorroTec.TorroTec_Resources.Resources.NoModificationsAreRequired;

                        Interaction.MsgBox(Msg, MsgBoxStyle.OkOnly, TorroTec.TorroTec_Resources.Resources.UpdateAGlassLaboratory);
                        return retVal;
                    }


                    // This builds the confirmation text that lists what the update adds. The user
                    // must answer Yes to go on.
                    Msg += TorroTec.TorroTec_Resources.Resources.ThisRoutineWillAdd + "\r";
                    if (!update2016)
                        Msg += "    " + TorroTec.TorroTec_Resources.Resources.DateOfAdmission + "\r";

                    // A No answer returns false before the GLASS field step. A Yes falls through
                    // to the GLASS field step below, which runs only in GLASS mode.
                    if (Interaction.MsgBox(Msg, MsgBoxStyle.YesNo, TorroTec.TorroTec_Resources.Resources.UpdateAGlassLaboratory) == MsgBoxResult.No)
                        return retVal;
                }

            }
            else
            {
                // The same GlassMode value is passed for both arguments, so a GLASS lab is also
                // created as single-isolate.
                modConfigurationRoutines.CreateNewLabDefault(GlassMode: Globals.Laboratory.GlassMode, singleIsolate: Globals.Laboratory.GlassMode);
                // There are 31 entries in the antibiotic switch below. The arrays are sized for
                // three passes over them, plus an unused slot 0.
                numRecs = 31;
                // With 31 codes this gives 94 slots, so indices 1 to 93 are usable. The array is
                // trimmed to the real count after the loop.
                Globals.s_labDrugs = new TorroTec.Drug[(numRecs * 3) + 1];
                //dimension the other module level arrays accordingly
                for (var item = 1; item <= (numRecs * 3); item++) { Globals.s_labDrugs[item].Initialize(); }
                // Panel matrices are indexed as [panel, drug]. A -1 in a cell puts that drug in
                // that panel.
                Globals.s_drugPanels = new int[(Globals.s_numPanels + 1), (numRecs * 3) + 1];
                Globals.s_drugPanelsSelective = new int[(Globals.s_numPanels + 1), (numRecs * 3) + 1];
                Globals.s_expertRulesAbxPanels = new ExpertAbxSelectivePanels[(Globals.s_numPanels + 1)];
                
                // The guideline dialog hands back its selection through a ref string. It is then
                // passed to Drug.GetGuidelines, and the result becomes both a column name in the
                // antibiotics table and each drug's DrugGuideline.
                using (var f = new GuidelineSelection())
                {
                    string lt = "GUIDELINES";
                    f.LoadForm(ref lt);
                    TorroTec.FormHelper.ShowModalChild(parentForm, f, false, FormStartPosition.CenterParent);
                    f.RetrieveFormOptions(ref GLASSAbx);
                }

                // An empty selection, meaning nothing was chosen, ends creation and returns false.
                // By this point the default lab and the resized global arrays are already in
                // place.
                if (!string.IsNullOrEmpty(GLASSAbx))
                    GLASSAbx = TorroTec.Drug.GetGuidelines(ref GLASSAbx);
                else
                    return false;


                // A single DataView over the antibiotics table is reused. Its RowFilter is
                // replaced for each drug lookup.
                var GLASSAbxView = new System.Data.DataView(Globals.s_antibioticsTable);
                // The outer loop runs over every test code from 0 to ANIM_BKPNT, and the inner
                // loop over the 31 drugs. Each kept pair becomes one lab drug, in test-code-major
                // order.
                for (TorroTec.Drug.TestCodes i = 0; i <= TorroTec.Drug.TestCodes.ANIM_BKPNT; i++)
                {                    
                        for (var r = 1; r <= numRecs; r++) //sets drugPanel values
                        {
                            // Each flag picks one or more panels in the matrix further down. They
                            // are reset for every drug, so only the flags set in that drug's case
                            // apply.
                            var ecFlag = false;
                            var sFlag = false;
                            var qFlag = false;
                            var xFlag = false;
                            var cFlag = false;
                            var ctxFlag = false;
                            var czFlag = false;
                            var fosFlag = false;
                            var mfFlag = false;
                            var pgFlag = false;
                            var amFlag = false;
                            var tzFlag = false;

                            // This maps the position r to an antibiotic code and its panel flags.
                            // For example, r = 6 gives CTX with eight flags set, which puts it in
                            // panels 3, 7, 8, 9, 10, 13 and 16, and makes it one of the drugs kept
                            // for ANIM_BKPNT.
                            switch (r)
                            {
                                case 1:
                                    abxCode = "AMK";
                                    pgFlag = true;
                                    tzFlag = true;
                                    break;
                                case 2:
                                    abxCode = "AMP";
                                    amFlag = true;
                                    xFlag = true;
                                    break;
                                case 3:
                                    abxCode = "AZM";
                                    qFlag = true;
                                    xFlag = true;
                                    fosFlag = true;
                                    break;
                                case 4:
                                    abxCode = "FEP";
                                    czFlag = true;
                                    ctxFlag = true;
                                    break;
                                case 5:
                                    abxCode = "CFM";
                                    qFlag = true;
                                    break;
                                case 6:
                                    abxCode = "CTX";
                                    sFlag = true;
                                    czFlag = true;
                                    amFlag = true;
                                    ctxFlag = true;
                                    fosFlag = true;
                                    xFlag = true;
                                    ecFlag = true;
                                    mfFlag = true;
                                    break;
                                case 7:
                                    abxCode = "FOX";
                                    cFlag = true;
                                    break;
                                case 8:
                                    abxCode = "CAZ";
                                    czFlag = true;
                                    ctxFlag = true;
                                    tzFlag = true;
                                    xFlag = true;
                                    fosFlag = true;
                                    break;
                                case 9:
                                    abxCode = "CRO";
                                    sFlag = true;
                                    czFlag = true;
                                    amFlag = true;
                                    ctxFlag = true;
                                    qFlag = true;
                                    fosFlag = true;
                                    xFlag = true;
                                    ecFlag = true;
                                    mfFlag = true;
                                    break;
                                case 10:
                                    abxCode = "CIP";
                                    czFlag = true;
                                    amFlag = true;
                                    ctxFlag = true;
                                    qFlag = true;
                                    fosFlag = true;
                                    xFlag = true;
                                    mfFlag = true;
                                    break;
                                case 11:
                                    abxCode = "COL";
                                    pgFlag = true;
                                    czFlag = true;
                                    ctxFlag = true;
                                    tzFlag = true;
                                    break;
                                case 12:
                                    abxCode = "DOR";
                                    pgFlag = true;
                                    czFlag = true;
                                    ctxFlag = true;
                                    tzFlag = true;
                                    xFlag = true;
                                    break;
                                case 13:
                                    abxCode = "ETP";
                                    czFlag = true;
                                    ctxFlag = true;
                                    xFlag = true;
                                    break;
                                case 14:
                                    abxCode = "GEN";
                                    pgFlag = true;
                                    qFlag = true;
                                    tzFlag = true;
                                    break;
                                case 15:
                                    abxCode = "IPM";
                                    pgFlag = true;
                                    czFlag = true;
                                    ctxFlag = true;
                                    tzFlag = true;
                                    xFlag = true;
                                    break;
                                case 16:
                                    abxCode = "LVX";
                                    czFlag = true;
                                    amFlag = true;
                                    ctxFlag = true;
                                    xFlag = true;
                                    fosFlag = true;
                                    break;
                                case 17:
                                    abxCode = "MEM";
                                    pgFlag = true;
                                    czFlag = true;
                                    ctxFlag = true;
                                    tzFlag = true;
                                    xFlag = true;
                                    break;
                                case 18:
                                    abxCode = "MNO";
                                    pgFlag = true;
                                    break;
                                case 19:
                                    abxCode = "OXA";
                                    cFlag = true;
                                    ecFlag = true;
                                    break;
                                case 20:
                                    abxCode = "PEN";
                                    sFlag = true;
                                    mfFlag = true;
                                    ecFlag = true;
                                    break;
                                case 21:
                                    abxCode = "SPT";
                                    qFlag = true;
                                    break;
                                case 22:
                                    abxCode = "TGC";
                                    pgFlag = true;
                                    break;
                                case 23:
                                    abxCode = "SXT";
                                    czFlag = true;
                                    amFlag = true;
                                    ctxFlag = true;
                                    xFlag = true;
                                    fosFlag = true;
                                    ecFlag = true;
                                    break;
                                case 24:
                                    abxCode = "AMC";
                                    amFlag = true;
                                    break;
                                case 25:
                                    abxCode = "CHL";
                                    xFlag = true;
                                    break;
                                case 26:
                                    abxCode = "ERY";
                                    ecFlag = true;
                                    break;
                                case 27:
                                    abxCode = "MEC";
                                    czFlag = true;
                                    ctxFlag = true;
                                    break;
                                case 28:
                                    abxCode = "NIT";
                                    czFlag = true;
                                    break;
                                case 29:
                                    abxCode = "RIF";
                                    mfFlag = true;
                                    break;
                                case 30:
                                    abxCode = "TOB";
                                    tzFlag = true;
                                    break;
                                case 31:
                                    abxCode = "TZP";
                                    tzFlag = true;
                                    break;

                            }

                        // Potency is looked up only for test code 0. Every later test code stores
                        // an empty potency.
                        if (i == 0)
                        {
                            // This filters to the row whose CALNEVIO_ABX_CODE matches and whose
                            // column named after the chosen guideline is 1. The code is escaped so
                            // that a quote cannot break the filter expression.
                            GLASSAbxView.RowFilter = string.Format("[CALNEVIO_ABX_CODE] = '{0}' AND [{1}] = 1", TorroTec.String_Ext.EscapeRowFilterTerm(abxCode), GLASSAbx);
                            potency = string.Empty;
                            // When several rows match, the first row's POTENCY is used. When none
                            // match, the lookup retries against the CLSI column, unless CLSI was
                            // already the guideline, and potency stays empty if that also finds
                            // nothing.
                            if (GLASSAbxView.Count >= 1)
                            {
                                potency = TorroTec.DatabaseHelper.NullSafeString(GLASSAbxView[0]["POTENCY"]);
                            }
                            else if (GLASSAbx != "CLSI")
                            {
                                GLASSAbxView.RowFilter = string.Format("[CALNEVIO_ABX_CODE] = '{0}' AND [CLSI] = 1", TorroTec.String_Ext.EscapeRowFilterTerm(abxCode));
                                if (GLASSAbxView.Count >= 1)
                                    potency = TorroTec.DatabaseHelper.NullSafeString(GLASSAbxView[0]["POTENCY"]);
                            }
                        }
                        else
                        {
                            potency = string.Empty;
                        }

                        // At the ANIM_BKPNT test code only drugs with sFlag get an entry (CTX, CRO
                        // and PEN). Every other drug is skipped before the counter moves, so no
                        // slot is used.
                        if ((i == TorroTec.Drug.TestCodes.ANIM_BKPNT) & (!sFlag))
                        {
                            continue;
                        }

                        labDrugCount += 1;
                        // A ref local, so the field assignments below land in the array slot
                        // itself.
                        ref TorroTec.Drug ld_ = ref Globals.s_labDrugs[labDrugCount];
                        ld_.DrugCode = abxCode;
                        ld_.DiskPotency = potency;
                        ld_.DrugGuideline = GLASSAbx;
                        ld_.TestMethod = i;
                        var QCFlag = true;
                        // The complete drug code is built from code, guideline, test method and
                        // potency, with the QC flag set to true. Entries for later test codes are
                        // built with an empty potency.
                        ld_.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(ld_.DrugCode, ld_.DrugGuideline,
                            ld_.TestMethod, ld_.DiskPotency, QCFlag);
                        
                        {
                            // Panel rows are fixed by flag: cFlag→1, ecFlag→3, czFlag or
                            // ctxFlag→both 7 and 8, xFlag→9, fosFlag→10, tzFlag→11, pgFlag→12,
                            // amFlag→13, qFlag→15, mfFlag→16. Columns match the 1-based
                            // labDrugCount.
                            if (cFlag)
                                Globals.s_drugPanels[1, labDrugCount] = -1;
                            if (ecFlag)
                                Globals.s_drugPanels[3, labDrugCount] = -1;
                            if (czFlag | ctxFlag)
                            {
                                Globals.s_drugPanels[7, labDrugCount] = -1;
                                Globals.s_drugPanels[8, labDrugCount] = -1;
                            }

                            if (xFlag)
                                Globals.s_drugPanels[9, labDrugCount] = -1;
                            if (fosFlag)
                                Globals.s_drugPanels[10, labDrugCount] = -1;
                            if (tzFlag)
                                Globals.s_drugPanels[11, labDrugCount] = -1;
                            if (pgFlag)
                                Globals.s_drugPanels[12, labDrugCount] = -1;
                            if (amFlag)
                                Globals.s_drugPanels[13, labDrugCount] = -1;
                            if (qFlag)
                                Globals.s_drugPanels[15, labDrugCount] = -1;
                            if (mfFlag)
                                Globals.s_drugPanels[16, labDrugCount] = -1;
                        }
                    }
                }

                // This trims the drug array to the entries actually filled, keeping slot 0.
                Array.Resize(ref Globals.s_labDrugs, labDrugCount + 1);
                // The panel matrix is rebuilt with 21 panel rows and one column per kept drug.
                // Rows are copied across from the oversized matrix by CopyPanelRows.
                var drugPanels = new int[21, labDrugCount + 1];
                modConfigurationRoutines.CopyPanelRows(Globals.s_drugPanels, drugPanels);
                Globals.s_drugPanels = drugPanels;
                // The selective panels are not copied; they restart as an all-zero matrix of the
                // new width.
                Globals.s_drugPanelsSelective = new int[21, Globals.s_labDrugs.Length];
                Array.Resize(ref Globals.s_expertRulesAbxPanels, 21);
                // Profile membership starts as a 31-row matrix of zeros, one column per drug.
                Globals.s_profileDrugs = new int[31, labDrugCount + 1];
                //the first guideline in the s_labDrugs array is enough to 
                //figure out the reference we have to use for breakpoints

                modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);
                // The guideline and test method of the first drug set the lab-wide defaults. With
                // no drugs left, only the reference is set, to CLSI, and the default test method
                // stays unchanged.
                if (Globals.s_labDrugs.GetUpperBound(0) >= 1)
                {
                    Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                    Globals.Laboratory.DefaultTestMethod = (int)(Globals.s_labDrugs[1].TestMethod);
                }
                else
                {
                    Globals.Laboratory.BreakpointReference = "CLSI";
                }

                // A wait cursor is shown only around UpdateBreakpoints. An exception there would
                // leave the wait cursor on.
                parentForm.Cursor = Cursors.WaitCursor;
                modConfigurationRoutines.UpdateBreakpoints();
                parentForm.Cursor = Cursors.Arrow;
                modConfigurationRoutines.SetProfileNames();
                // This puts back the country code, lab code and lab name captured at entry.
                Globals.Laboratory.CountryCode = cCode;
                Globals.Laboratory.LaboratoryCode = lName;
                Globals.Laboratory.LaboratoryName = lCode;
            }
            //to account for previously developed lab files
            //before GLASS came into being
            //we have to add the GLASS data fields when updating or creating
            if (Globals.Laboratory.GlassMode)
            {
                // GLASS field definitions come from the data fields table filtered by the GLASS
                // format. Nothing is added when ReadModuleFields returns false.
                string fileFormat = TorroTec.DataFileFormats.GLASS;
                if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, fileFormat, ref newDataField, false))
                {
                    // Both arrays are walked from index 1, and a field is added only if no
                    // existing lab field has the same dbName.
                    var aFieldCount = newDataField.GetUpperBound(0);
                    for (var countDataFields = 1; countDataFields <= aFieldCount; countDataFields++)
                    {
                        alreadyThere = false;
                        ref TorroTec.DataField ndf = ref newDataField[countDataFields];
                        var countLabFields = Globals.s_labDataFields.GetUpperBound(0);
                        for (var nlf = 1; nlf <= countLabFields; nlf++)
                        {
                            // StrComp with CompareMethod.Text matches names regardless of letter
                            // case, so names that differ only in case count as duplicates.
                            if (Strings.StrComp(ndf.dbName, Globals.s_labDataFields[nlf].dbName, CompareMethod.Text) == 0)
                            {
                                alreadyThere = true;
                                break;
                            }
                        }
                        if (!alreadyThere)
                        {
                            // Each new field is inserted just after the last counted field without
                            // antibiotics, and the counter grows first so it points at the slot
                            // being inserted.
                            Globals.s_numLabDataFieldsWithoutAbx += 1;
                            // This grows the array by exactly one slot. For example, with an upper
                            // bound of 25 and the counter now 11, the new upper bound is 26.
                            Array.Resize(ref Globals.s_labDataFields, Globals.s_labDataFields.GetUpperBound(0) + 1 + 1);
                            var last = Globals.s_numLabDataFieldsWithoutAbx + 1;
                            // Continuing the example, this moves elements down from 26 to 12, each
                            // taking its left neighbour, so old slots 11 to 25 shift to 12 to 26
                            // and slot 11 is free.
                            for (var n = Globals.s_labDataFields.GetUpperBound(0); n >= last; n--)
                            {
                                Globals.s_labDataFields[n] = Globals.s_labDataFields[n - 1];
                            }

                            // The freed slot is cleared to a default DataField before
                            // DefineDataField fills it at the counter's index from the GLASS
                            // definition.
                            Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = addDataField;
                            modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref ndf.dbName, ref ndf.dbLength, ref ndf.dbType, ref ndf.Description, ref ndf.Category, ref ndf.CodeList.DictListType, ref ndf.CodeList.DictFilePath, ref ndf.CodeList.DictFileName, ref ndf.CodeList.DictFieldNameCalnevioCode, ref ndf.CodeList.DictFieldNameDescription, ref ndf.Human, ref ndf.Animal, ref ndf.Food, ref ndf.Environment, ref ndf.IsolateListing);
                        }
                    }
                }
            }

            if (!updateGlassLab)
            {
                // Only on creation, the first field named Institution gets a length of 6, and the
                // loop stops there.
                bool haveTKK = false;
                var last = Globals.s_labDataFields.GetUpperBound(0);
                for (var n = 1; n <= last; n++)
                {
                    ref TorroTec.DataField ldf = ref Globals.s_labDataFields[n];
                    if ((ldf.dbName ?? "") == (TorroTec.CommonFields.Location.Institution ?? ""))
                    {
                        ldf.dbLength = 6;
                        haveTKK = true;
                    }

                    if (haveTKK)
                        break;
                }
            }
            // Only a new lab gets the default department list, loaded from the application code
            // path. An update keeps its current departments.
            if (!updateGlassLab)
            {
                //Get lab departments from base folder
                Globals.s_departments = TorroTec.DepartmentTypes.DefaultList(Globals.s_applicationCodePath);
            }

            // Every path that reaches this point reports success, including updates where GLASS
            // mode is off and no fields were added.
            retVal = true;
            return retVal;
        }
    }
}
