/*
 * Chooses, for one tested organism, which susceptibility breakpoint applies to each drug and which
 * further breakpoints are kept alongside it. With the interpretation engine, breakpoint rows are
 * grouped, ranked by breakpoint type and converted straight into an additional-breakpoint array,
 * leaving the primary array untouched. Otherwise the database rows are sorted by drug, type rank
 * and host, then walked once. Each row is matched at species, special-code, genus or group, or
 * whole-class level. Per-type flag tables record which levels have already supplied a breakpoint
 * for each drug, and those flags decide whether a later row becomes primary through
 * SetPrimaryBreakpoint or is queued through AppendAdditionalBreakpoint. Both output arrays keep an
 * empty slot at index 0 and use drug numbers from index 1.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using Breakpoint = AMR_Engine.Breakpoint;
using InterpretationConfiguration = AMR_Engine.InterpretationConfiguration;
using Organism = TorroTec.Organism;
using Drug = TorroTec.Drug;

namespace CALNEVIO
{
  internal static partial class modDatabaseTools
  {
    /// <summary>
    /// Fills CurrentDrugLocal, indexed by drug number, with primary breakpoints and replaces
    /// AdditionalBreakpointsLocal with the extra ones. DrugLocal, SpeciesBreakpointsLocal and both
    /// outputs share one layout: index 0 is unused and real entries start at 1. When
    /// useInterpretationEngine is true, interpretationConfig and relevantBreakpoints are read and
    /// SpeciesBreakpointsLocal is not. When it is false, the two optional arguments are never read.
    /// </summary>
    public static void ExceptionLoop(
      Organism TheOrganism,
      Drug[] DrugLocal,
      ref CurrentDrug[] CurrentDrugLocal,
      SpecialBreakpoint[] SpeciesBreakpointsLocal,
      ref CurrentDrug[] AdditionalBreakpointsLocal,
      bool useInterpretationEngine = false,
      InterpretationConfiguration interpretationConfig = null,
      List<Breakpoint> relevantBreakpoints = null)
    {
      // Both paths replace this before returning. Assigning a one-element array first means the
      // ref argument already holds only the empty index-0 slot while the work runs.
      AdditionalBreakpointsLocal = new CurrentDrug[1];
      // Collects the database path's additional breakpoints without the index-0 slot. A later
      // species row can still remove entries from it, and the slot is inserted only at the very
      // end.
      List<CurrentDrug> additionalBreakpointsTemp = new List<CurrentDrug>();
      // org is used only for species matching and the NFR exclusions, and there the code scp is
      // matched as sau. TheOrganism.Code itself stays unchanged for the ECO, HIN, NME, BSA, BSB
      // and CDF checks.
      string org = TheOrganism.Code;
      if (org == "scp")
        org = "sau";

      // Breakpoint type priority: lower rank wins.
      Dictionary<string, int> breakpointTypeOrder = new Dictionary<string, int>();
      // A configured list ranks types by position, starting at 1: a list of ECOFF then Human gives
      // ECOFF 1 and Human 2. Any type missing from the dictionary later sorts last with
      // int.MaxValue. Dictionary.Add throws if the list names a type twice. The configured list is
      // used only when the engine is on, so the database path always gets the default order below.
      if (useInterpretationEngine && interpretationConfig.PrioritizedBreakpointTypes != null && interpretationConfig.PrioritizedBreakpointTypes.Count != 0)
      {
        for (int i = 0; i <= interpretationConfig.PrioritizedBreakpointTypes.Count - 1; i++)
          breakpointTypeOrder.Add(interpretationConfig.PrioritizedBreakpointTypes[i], i + 1);
      }
      else
      {
        // Fall back to the conventional default order (Human > Animal > ECOFF).
        breakpointTypeOrder.Add("Human", 1);
        breakpointTypeOrder.Add("Animal", 2);
        breakpointTypeOrder.Add("ECOFF", 3);
      }

      // Engine path: every relevant breakpoint becomes an additional breakpoint. CurrentDrugLocal
      // is never written here, and the method returns before any database row is looked at.
      if (useInterpretationEngine)
      {
        // A list with the placeholder first, so that ToArray keeps the one-based layout the
        // callers index by drug number.
        List<CurrentDrug> tempAdditionalBreakpoints = new List<CurrentDrug>(1);
        tempAdditionalBreakpoints.Add(default(CurrentDrug)); // placeholder at index 0

        // Build a drug lookup for this analysis
        var testLookup = new Dictionary<string, int>();
        // Maps each complete drug code to its index in DrugLocal, skipping the unused slot 0;
        // these indexes become the DrugNumber values. Dictionary.Add throws if two drugs share a
        // DrugCodeComplete.
        for (int i = 1; i <= DrugLocal.Count() - 1; i++)
          testLookup.Add(DrugLocal[i].DrugCodeComplete, i);

        // Makes one group per guideline, year, breakpoint type, host, test code and test method.
        // OrderBy is stable, so groups of equal rank keep the order in which their first row
        // appears in relevantBreakpoints. With the default order, Human groups come first, then
        // Animal, then ECOFF, then unknown types.
        var orderedLists = relevantBreakpoints
            .GroupBy(bp => new { bp.GUIDELINES, bp.YEAR, bp.BREAKPOINT_TYPE, bp.HOST, bp.CALNEVIO_TEST, bp.TEST_METHOD })
            .OrderBy(grp => breakpointTypeOrder.ContainsKey(grp.Key.BREAKPOINT_TYPE) ? breakpointTypeOrder[grp.Key.BREAKPOINT_TYPE] : int.MaxValue)
            .ToList();

        orderedLists.ForEach(breakpointSet =>
        {
          // bpTestMethods lists the forms in which this group's rows are emitted. Depending on
          // which test codes the analysis contains, an MIC group can yield an MIC copy, an ETEST
          // copy, both or neither.
          var bpTestMethods = new List<string>();
          string etestDisk = string.Empty;

          // TEST_METHOD query
          if ((breakpointSet.Key.TEST_METHOD ?? "") == "MIC")
          {
            // The MIC copy is produced only if the analysis contains the group's own test code.
            if (testLookup.ContainsKey(breakpointSet.Key.CALNEVIO_TEST))
              bpTestMethods.Add("MIC");

            // The ETEST code is the test code with its last character replaced by E, so a code
            // ABCD becomes ABCE. The MIC rows are reused for that drug only if the analysis
            // contains the derived code.
            etestDisk = breakpointSet.Key.CALNEVIO_TEST;
            etestDisk = etestDisk.Substring(0, etestDisk.Length - 1) + Conversions.ToString('E');
            if (testLookup.ContainsKey(etestDisk))
              bpTestMethods.Add("ETEST");
          }
          else
            bpTestMethods.Add(breakpointSet.Key.TEST_METHOD);

          // Each test form produces one CurrentDrug per row in the group. An MIC group present in
          // both forms therefore adds every row twice, once under each drug number.
          foreach (string testRun in bpTestMethods)
          {
            foreach (Breakpoint thisBreakpoint in breakpointSet.ToList())
            {
              // Type, host and site of infection are copied from the row as they are. The numeric
              // limits depend on the breakpoint type and test method below.
              CurrentDrug thisDrug = new CurrentDrug
              {
                BreakpointType = thisBreakpoint.BREAKPOINT_TYPE,
                Host = thisBreakpoint.HOST,
                SiteOfInfection = thisBreakpoint.SITE_OF_INFECTION
              };

              // ETEST copies point at the derived code's index; every other copy points at the
              // index of the row's own test code.
              if ((testRun ?? "") == "ETEST")
                thisDrug.DrugNumber = testLookup[etestDisk];
              else
                thisDrug.DrugNumber = testLookup[thisBreakpoint.CALNEVIO_TEST];

              // Set LowBreakPoint and HighBreakPoint from the breakpoint data
              if ((thisBreakpoint.BREAKPOINT_TYPE ?? "") == "ECOFF")
              {
                // ECOFF rows carry a single cut-off in ECV_ECOFF. For disk tests, low becomes 0
                // and high becomes the cut-off minus one, so ECV 20 gives 0 and 19. A zero cut-off
                // stays 0 rather than becoming -1.
                if ((thisBreakpoint.TEST_METHOD ?? "") == "DISK")
                {
                  thisDrug.LowBreakPoint = 0F;
                  thisDrug.HighBreakPoint = (float)thisBreakpoint.ECV_ECOFF;
                  if (thisDrug.HighBreakPoint != 0F)
                    thisDrug.HighBreakPoint -= 1F;
                }
                else
                {
                  // For non-disk ECOFF rows, the cut-off becomes the low value unchanged and the
                  // high value is 0.
                  thisDrug.LowBreakPoint = (float)thisBreakpoint.ECV_ECOFF;
                  thisDrug.HighBreakPoint = 0F;
                }
              }
              else
              {
                // Disk clinical rows turn the R and S zone limits into the span strictly between
                // them: R 14 and S 18 give low 15 and high 17. A limit of zero is kept at 0
                // instead of being shifted.
                if ((thisBreakpoint.TEST_METHOD ?? "") == "DISK")
                {
                  thisDrug.LowBreakPoint = (float)thisBreakpoint.R;
                  thisDrug.HighBreakPoint = (float)thisBreakpoint.S;
                  if (thisDrug.LowBreakPoint != 0F)
                    thisDrug.LowBreakPoint += 1F;
                  if (thisDrug.HighBreakPoint != 0F)
                    thisDrug.HighBreakPoint -= 1F;
                }
                else
                {
                  // Other methods copy S to low and R to high unchanged, so S 2 and R 8 give 2 and
                  // 8.
                  thisDrug.LowBreakPoint = (float)thisBreakpoint.S;
                  thisDrug.HighBreakPoint = (float)thisBreakpoint.R;
                }
                thisDrug.IntermediateRange = thisBreakpoint.I;
                thisDrug.SDD_Range = thisBreakpoint.SDD;
              }

              tempAdditionalBreakpoints.Add(thisDrug);
            }
          }
        });

        // The engine result replaces the array as a whole, and the early return skips all of the
        // database matching below.
        AdditionalBreakpointsLocal = tempAdditionalBreakpoints.ToArray();
        return;
      }

      // Without the engine: species, genus and group breakpoints from the database

      var GRAM_POSITIVE_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      // Each flag table maps a breakpoint type, compared without regard to case, to a bool array
      // indexed by drug number. A true entry means a row from that level (species, genus, group or
      // whole class) has already been handled for that drug and type. The tables start empty and
      // gain a row for each type lazily inside the loop.
      var GRAM_NEGATIVE_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var EBC_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var EBC_SPECIAL_II = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var NFR_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var COF_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var FUN_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var AN_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var STR_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var SVI_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var BS_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var BCS_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var SPECIES_B1 = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var STA_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var SCN_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var HA_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var ENT_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var COR_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var PS_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var KL_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var EN_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var AC_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var SAL_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var SHI_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var CAM_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var AER_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var BD_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var BAC_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var CAN_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var ASP_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var MAX_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var MTX_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var SGM_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var RGM_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var PAS_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var AEC_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var PR_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var PRV_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var CI_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var RAO_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var MOR_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var PRT_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var PBI_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var LAC_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var LEU_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var PED_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var AGT_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var CAR_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var VI_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var MIC_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var BR_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var ABI_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var KIN_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var GCT_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var GEM_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var LAT_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var ACB_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var NOC_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var RHD_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var GOR_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var TSK_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var ACM_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var DET_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var NOD_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);
      var STP_SPECIAL = new Dictionary<string, bool[]>(StringComparer.InvariantCultureIgnoreCase);

      // allSpecials holds every flag table. A newly seen breakpoint type can then be added to all
      // of them at once, and the species branch can pass every level to IsPrimaryBreakpointSet
      // together.
      var allSpecials = new Dictionary<string, bool[]>[]
      {
        GRAM_POSITIVE_SPECIAL, STA_SPECIAL, HA_SPECIAL, ENT_SPECIAL, COR_SPECIAL, PS_SPECIAL, KL_SPECIAL,
        EN_SPECIAL, AC_SPECIAL, SAL_SPECIAL, SHI_SPECIAL, CAM_SPECIAL, AER_SPECIAL, BD_SPECIAL, BAC_SPECIAL,
        CAN_SPECIAL, ASP_SPECIAL, GRAM_NEGATIVE_SPECIAL, EBC_SPECIAL, EBC_SPECIAL_II, NFR_SPECIAL, COF_SPECIAL,
        FUN_SPECIAL, AN_SPECIAL, STR_SPECIAL, SVI_SPECIAL, MAX_SPECIAL, MTX_SPECIAL, SGM_SPECIAL, RGM_SPECIAL,
        BCS_SPECIAL, PAS_SPECIAL, AEC_SPECIAL, PR_SPECIAL, PRV_SPECIAL, CI_SPECIAL, RAO_SPECIAL, MOR_SPECIAL,
        PRT_SPECIAL, PBI_SPECIAL, LAC_SPECIAL, LEU_SPECIAL, PED_SPECIAL, AGT_SPECIAL, CAR_SPECIAL, VI_SPECIAL,
        MIC_SPECIAL, BR_SPECIAL, ABI_SPECIAL, KIN_SPECIAL, GCT_SPECIAL, GEM_SPECIAL, LAT_SPECIAL, ACB_SPECIAL,
        NOC_SPECIAL, RHD_SPECIAL, GOR_SPECIAL, TSK_SPECIAL, ACM_SPECIAL, DET_SPECIAL, NOD_SPECIAL, STP_SPECIAL,
        BS_SPECIAL, SCN_SPECIAL, SPECIES_B1
      };

      // Collects into a set the organism codes that ExpandOrganisms returns for ECO. It passes a
      // two-slot array whose index 0 is empty, following the one-based layout. ECO rows apply only
      // to organisms in this set.
      Organism ecoOrganism = default(Organism);
      ecoOrganism.Initialize();
      ecoOrganism.Code = "ECO";
      var ecoOrganisms = new Organism[] { default(Organism), ecoOrganism };
      var ecoList = new HashSet<string>();
      foreach (string code in modAnalysisRoutines.ExpandOrganisms(ecoOrganisms))
        ecoList.Add(code);

      // The same expansion, done for HIN rows.
      Organism hinOrganism = default(Organism);
      hinOrganism.Initialize();
      hinOrganism.Code = "HIN";
      var hinOrganisms = new Organism[] { default(Organism), hinOrganism };
      var hinList = new HashSet<string>();
      foreach (string code in modAnalysisRoutines.ExpandOrganisms(hinOrganisms))
        hinList.Add(code);

      // The same expansion, done for NME rows.
      Organism nmeOrganism = default(Organism);
      nmeOrganism.Initialize();
      nmeOrganism.Code = "NME";
      var nmeOrganisms = new Organism[] { default(Organism), nmeOrganism };
      var nmeList = new HashSet<string>();
      foreach (string code in modAnalysisRoutines.ExpandOrganisms(nmeOrganisms))
        nmeList.Add(code);

      // The sort below keeps all rows of one drug together, puts higher-ranked types first and
      // then orders by host. Each drug's rows are therefore matched in priority order, which
      // decides which row reaches the primary slot first.
      SpecialBreakpoint[] NewSpeciesBreakpoints = new SpecialBreakpoint[1];

      // Keep the empty slot at index 0 and order the rest by drug, breakpoint type priority and host.
      NewSpeciesBreakpoints = NewSpeciesBreakpoints.Concat(SpeciesBreakpointsLocal.Skip(1).OrderBy(bp => bp.DrugNumber).ThenBy(bp => breakpointTypeOrder.ContainsKey(bp.BreakpointType ?? "") ? breakpointTypeOrder[bp.BreakpointType ?? ""] : int.MaxValue).ThenBy(bp => bp.Host)).ToArray();
      // Information.UBound returns the last index, so the loop covers slots 1 to the end and skips
      // the empty slot 0.
      for (int index = 1; index <= Information.UBound(NewSpeciesBreakpoints, 1); ++index)
      {
        // A ref alias to the array element. SetPrimaryBreakpoint receives the same array and
        // index, so both refer to one entry.
        ref SpecialBreakpoint thisBreakpoint = ref NewSpeciesBreakpoints[index];
        int drugNumber = thisBreakpoint.DrugNumber;
        // Rows with a blank type are flagged as Human. AppendAdditionalBreakpoint still receives
        // the row's own BreakpointType.
        string bpType = DatabaseHelper.NullSafeString(thisBreakpoint.BreakpointType);
        if (string.IsNullOrWhiteSpace(bpType))
          bpType = "Human";

        // All tables gain a key for a type together, so checking one table is enough. Each array
        // has UBound(DrugLocal)+1 entries, so any drug number from 0 to the last DrugLocal index
        // can be flagged.
        if (!GRAM_POSITIVE_SPECIAL.ContainsKey(bpType))
        {
          foreach (var dict in allSpecials)
          {
            var arr = new bool[Information.UBound(DrugLocal, 1) + 1];
            dict.Add(bpType, arr);
          }
        }

        // A code equal to its own lower-case form counts as a species code. A code such as abc
        // goes here, while upper-case genus or group codes such as STA fall through to the
        // branches below.
        if ((thisBreakpoint.OrganismCode ?? "") == (thisBreakpoint.OrganismCode.NullSafeLowerInvariant() ?? ""))
        {
          // Species-level breakpoint
          if ((thisBreakpoint.OrganismCode ?? "") == (org ?? ""))
          {
            // On the first species row of this type for this drug, any additional breakpoints of
            // the same drug and type that were already gathered from broader levels are removed
            // from the list.
            if (!SPECIES_B1[bpType][drugNumber])
            {
              int capturedDrug = drugNumber;
              additionalBreakpointsTemp.RemoveAll(bp => bp.DrugNumber == capturedDrug && (bp.BreakpointType ?? "") == (bpType ?? ""));
            }

            // A species row becomes primary in either of two cases: IsPrimaryBreakpointSet reports
            // nothing for the drug, or it is the first species row of its type and the current
            // primary has that same type. In the second case it replaces a genus or group primary,
            // because && binds tighter than ||. Example: a STA Human row made drug 5 primary; the
            // first species Human row for drug 5 then takes its place.
            if (!IsPrimaryBreakpointSet(allSpecials, drugNumber)
                || !SPECIES_B1[bpType][drugNumber] && (CurrentDrugLocal[drugNumber].BreakpointType ?? "") == (bpType ?? ""))
            {
              SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
            }
            else
            {
              AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                         thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
            }

            // Marks the species level. This also blocks the genus, group and class branches below
            // for this drug and type.
            if (!SPECIES_B1[bpType][drugNumber])
              SPECIES_B1[bpType][drugNumber] = true;

            // The organism's class table is flagged as well, plus COF or EBC when the organism is
            // in those groups, so later class-wide rows find a more specific breakpoint already
            // recorded.
            int num = TheOrganism.TypeValue;
            if (num == OrganismGroups.GramPositiveOrganisms.TypeValue)
            {
              if (TheOrganism.Groups.Contains("COF"))
                COF_SPECIAL[bpType][drugNumber] = true;
              GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
            }
            else if (num == OrganismGroups.GramNegativeOrganisms.TypeValue)
            {
              if (TheOrganism.Groups.Contains("EBC"))
                EBC_SPECIAL[bpType][drugNumber] = true;
              GRAM_NEGATIVE_SPECIAL[bpType][drugNumber] = true;
            }
            else if (num == OrganismGroups.Anaerobes.TypeValue)
            {
              AN_SPECIAL[bpType][drugNumber] = true;
            }
          }
        }
        else if (new string[] { "ECO", "HIN", "NME" }.Contains(thisBreakpoint.OrganismCode))
        {
          switch (thisBreakpoint.OrganismCode.NullSafeUpperInvariant() ?? "")
          {
            case "ECO":
              // Applies only when the organism is in the expanded ECO set; otherwise nothing is
              // flagged.
              if (!ecoList.Contains(TheOrganism.Code))
                break;

              // Primary unless the EBC, EBC_SPECIAL_II or species flags are set for the drug. The
              // row then also marks the EBC and Gram-negative tables.
              if (!IsPrimaryBreakpointSet(new[] { EBC_SPECIAL, EBC_SPECIAL_II, SPECIES_B1 }, drugNumber))
                SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
              else
                AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                           thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);

              SPECIES_B1[bpType][drugNumber] = true;
              EBC_SPECIAL[bpType][drugNumber] = true;
              GRAM_NEGATIVE_SPECIAL[bpType][drugNumber] = true;
              break;

            case "HIN":
              // The same pattern for HIN rows, checked against the Gram-negative and species flags
              // only.
              if (!hinList.Contains(TheOrganism.Code))
                break;

              if (!IsPrimaryBreakpointSet(new[] { GRAM_NEGATIVE_SPECIAL, SPECIES_B1 }, drugNumber))
                SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
              else
                AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                           thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);

              SPECIES_B1[bpType][drugNumber] = true;
              GRAM_NEGATIVE_SPECIAL[bpType][drugNumber] = true;
              break;

            case "NME":
              // The same pattern for NME rows, using the NME expansion set.
              if (!nmeList.Contains(TheOrganism.Code))
                break;

              if (!IsPrimaryBreakpointSet(new[] { GRAM_NEGATIVE_SPECIAL, SPECIES_B1 }, drugNumber))
                SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
              else
                AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                           thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);

              SPECIES_B1[bpType][drugNumber] = true;
              GRAM_NEGATIVE_SPECIAL[bpType][drugNumber] = true;
              break;
          }
        }
        else if (!SPECIES_B1[bpType][drugNumber])
        {
          // The branch depends on the organism's type value. Organisms of any other type get no
          // genus, group or class breakpoints.
          int num = TheOrganism.TypeValue;
          if (num == OrganismGroups.GramPositiveOrganisms.TypeValue)
          {
            string upperInvariant = thisBreakpoint.OrganismCode.NullSafeUpperInvariant() ?? "";
            // A row for the whole Gram-positive class: primary unless the Gram-positive, COF or
            // species flags are set.
            if (upperInvariant == (OrganismGroups.GramPositiveOrganisms.Code ?? ""))
            {
              if (!IsPrimaryBreakpointSet(new[] { GRAM_POSITIVE_SPECIAL, COF_SPECIAL, SPECIES_B1 }, drugNumber))
                SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
              else
                AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                           thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
              GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
            }
            else
            {
              // Simple genus cases only pick their flag table here and share the handling after
              // the switch. The special cases do their own matching and leave genusSpecial null.
              Dictionary<string, bool[]> genusSpecial = null;
              switch (upperInvariant)
              {
                case "STA":
                  // STA rows apply to the STA genus. They are listed as additional only when no
                  // SCN or species row was taken, so the genus row is not listed beside one of
                  // those.
                  if (TheOrganism.GenusCode != "STA")
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { STA_SPECIAL, SCN_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else if (!SCN_SPECIAL[bpType][drugNumber] && !SPECIES_B1[bpType][drugNumber])
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  STA_SPECIAL[bpType][drugNumber] = true;
                  GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "SCN":
                  // SCN rows apply to organisms in the SCN group and also flag STA and
                  // Gram-positive. A later STA row for the drug is therefore not added as an
                  // additional breakpoint.
                  if (!TheOrganism.Groups.Contains("SCN"))
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { GRAM_POSITIVE_SPECIAL, STA_SPECIAL, SCN_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else if (!SPECIES_B1[bpType][drugNumber])
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  SCN_SPECIAL[bpType][drugNumber] = true;
                  STA_SPECIAL[bpType][drugNumber] = true;
                  GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "STR":
                  // STR rows follow the STA pattern; an SVI, BS- or species row already taken
                  // holds back the additional entry.
                  if (TheOrganism.GenusCode != "STR")
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { STR_SPECIAL, SVI_SPECIAL, BS_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else if (!SVI_SPECIAL[bpType][drugNumber] && !BS_SPECIAL[bpType][drugNumber] && !SPECIES_B1[bpType][drugNumber])
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  STR_SPECIAL[bpType][drugNumber] = true;
                  GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "SVI":
                  // SVI rows also flag STR, as SCN does for STA.
                  if (!TheOrganism.Groups.Contains("SVI"))
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { GRAM_POSITIVE_SPECIAL, STR_SPECIAL, SVI_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else if (!SPECIES_B1[bpType][drugNumber])
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  STR_SPECIAL[bpType][drugNumber] = true;
                  SVI_SPECIAL[bpType][drugNumber] = true;
                  GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "BS-":
                  // BS- rows follow the SVI pattern, for organisms in the BS- group.
                  if (!TheOrganism.Groups.Contains("BS-"))
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { GRAM_POSITIVE_SPECIAL, STR_SPECIAL, BS_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else if (!SPECIES_B1[bpType][drugNumber])
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  STR_SPECIAL[bpType][drugNumber] = true;
                  BS_SPECIAL[bpType][drugNumber] = true;
                  GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "ENT":
                  // Rows in these cases apply only when the organism's genus code equals the row
                  // code.
                  if (TheOrganism.GenusCode == "ENT") genusSpecial = ENT_SPECIAL;
                  break;
                case "COR":
                  if (TheOrganism.GenusCode == "COR") genusSpecial = COR_SPECIAL;
                  break;
                case "BCS":
                  if (TheOrganism.GenusCode == "BCS") genusSpecial = BCS_SPECIAL;
                  break;
                case "AEC":
                  if (TheOrganism.GenusCode == "AEC") genusSpecial = AEC_SPECIAL;
                  break;
                case "LEU":
                  if (TheOrganism.GenusCode == "LEU") genusSpecial = LEU_SPECIAL;
                  break;
                case "PED":
                  if (TheOrganism.GenusCode == "PED") genusSpecial = PED_SPECIAL;
                  break;
                case "MIC":
                  if (TheOrganism.GenusCode == "MIC") genusSpecial = MIC_SPECIAL;
                  break;
                case "ABI":
                  if (TheOrganism.GenusCode == "ABI") genusSpecial = ABI_SPECIAL;
                  break;
                case "GCT":
                  if (TheOrganism.GenusCode == "GCT") genusSpecial = GCT_SPECIAL;
                  break;
                case "LAT":
                  if (TheOrganism.GenusCode == "LAT") genusSpecial = LAT_SPECIAL;
                  break;
                case "NOC":
                  if (TheOrganism.GenusCode == "NOC") genusSpecial = NOC_SPECIAL;
                  break;
                case "RHD":
                  if (TheOrganism.GenusCode == "RHD") genusSpecial = RHD_SPECIAL;
                  break;
                case "GOR":
                  if (TheOrganism.GenusCode == "GOR") genusSpecial = GOR_SPECIAL;
                  break;
                case "TSK":
                  if (TheOrganism.GenusCode == "TSK") genusSpecial = TSK_SPECIAL;
                  break;
                case "ACM":
                  if (TheOrganism.GenusCode == "ACM") genusSpecial = ACM_SPECIAL;
                  break;
                case "DET":
                  if (TheOrganism.GenusCode == "DET") genusSpecial = DET_SPECIAL;
                  break;
                case "NOD":
                  if (TheOrganism.GenusCode == "NOD") genusSpecial = NOD_SPECIAL;
                  break;
                case "STP":
                  if (TheOrganism.GenusCode == "STP") genusSpecial = STP_SPECIAL;
                  break;
                case "COF":
                  // COF is matched by group membership, not by genus code.
                  if (TheOrganism.Groups.Contains("COF")) genusSpecial = COF_SPECIAL;
                  break;
                case "BSA":
                  // BSA, BSB and CDF rows match fixed lists of organism codes rather than a genus
                  // or group. BSA and BSB also flag STR; CDF flags only the Gram-positive table.
                  if (!(TheOrganism.Code == "bsa" || TheOrganism.Code == "spy"))
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { GRAM_POSITIVE_SPECIAL, STR_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  STR_SPECIAL[bpType][drugNumber] = true;
                  GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "BSB":
                  if (!(TheOrganism.Code == "bsb" || TheOrganism.Code == "sgc"))
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { GRAM_POSITIVE_SPECIAL, STR_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  STR_SPECIAL[bpType][drugNumber] = true;
                  GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "CDF":
                  if (!(TheOrganism.Code == "cdf" || TheOrganism.Code == "cd+" || TheOrganism.Code == "cd-"))
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { GRAM_POSITIVE_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
              }

              // Genus or group with its own flags only
              if (genusSpecial != null)
              {
                // Shared genus handling: primary unless this genus's flag or the species flag is
                // set. The row also flags the Gram-positive table, so a later class-wide row is
                // checked against it.
                if (!IsPrimaryBreakpointSet(new[] { genusSpecial, SPECIES_B1 }, drugNumber))
                  SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                else
                  AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                             thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                genusSpecial[bpType][drugNumber] = true;
                GRAM_POSITIVE_SPECIAL[bpType][drugNumber] = true;
              }
            }
          }
          else if (num == OrganismGroups.GramNegativeOrganisms.TypeValue)
          {
            string upperInvariant = thisBreakpoint.OrganismCode.NullSafeUpperInvariant() ?? "";
            // A row for the whole Gram-negative class, checked against the Gram-negative, EBC and
            // species flags.
            if (upperInvariant == (OrganismGroups.GramNegativeOrganisms.Code ?? ""))
            {
              if (!IsPrimaryBreakpointSet(new[] { GRAM_NEGATIVE_SPECIAL, EBC_SPECIAL, SPECIES_B1 }, drugNumber))
                SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
              else
                AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                           thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
              GRAM_NEGATIVE_SPECIAL[bpType][drugNumber] = true;
            }
            else
            {
              Dictionary<string, bool[]> genusSpecial = null;
              // These are set by genera that also belong to a wider group, so the shared block
              // below also flags NFR or the EBC tables.
              bool alsoNonFermenter = false;
              bool alsoEnterobacterales = false;
              switch (upperInvariant)
              {
                case "EBC":
                  // EBC rows are not listed as additional once a KL-, EN-, SAL or SHI genus row
                  // (each sets EBC_SPECIAL_II) or a species row has been taken for the drug.
                  if (!TheOrganism.Groups.Contains("EBC"))
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { EBC_SPECIAL, EBC_SPECIAL_II, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else if (!EBC_SPECIAL_II[bpType][drugNumber] && !SPECIES_B1[bpType][drugNumber])
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  EBC_SPECIAL[bpType][drugNumber] = true;
                  GRAM_NEGATIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "NFR":
                  // NFR rows skip the AC- genus, organisms in s_nfrExceptions and the codes pae
                  // and pma. These checks are made on org, so scp is tested as sau.
                  if (!TheOrganism.Groups.Contains("NFR") || TheOrganism.GenusCode == "AC-" || s_nfrExceptions.Contains(org) || org == "pae" || org == "pma")
                    break;
                  genusSpecial = NFR_SPECIAL;
                  break;
                case "PS-":
                  if (TheOrganism.GenusCode != "PS-")
                    break;
                  genusSpecial = PS_SPECIAL;
                  alsoNonFermenter = true;
                  break;
                case "HAE":
                // Both the HAE and HA- row codes use the HA- genus table.
                case "HA-":
                  if (TheOrganism.GenusCode == "HA-") genusSpecial = HA_SPECIAL;
                  break;
                case "KL-":
                  if (TheOrganism.GenusCode != "KL-")
                    break;
                  genusSpecial = KL_SPECIAL;
                  alsoEnterobacterales = true;
                  break;
                case "EN-":
                  if (TheOrganism.GenusCode != "EN-")
                    break;
                  genusSpecial = EN_SPECIAL;
                  alsoEnterobacterales = true;
                  break;
                case "AC-":
                  if (TheOrganism.GenusCode != "AC-")
                    break;
                  genusSpecial = AC_SPECIAL;
                  alsoNonFermenter = true;
                  break;
                case "SAL":
                  if (TheOrganism.GenusCode != "SAL")
                    break;
                  genusSpecial = SAL_SPECIAL;
                  alsoEnterobacterales = true;
                  break;
                case "SHI":
                  if (TheOrganism.GenusCode != "SHI")
                    break;
                  genusSpecial = SHI_SPECIAL;
                  alsoEnterobacterales = true;
                  break;
                case "CAM":
                  if (TheOrganism.GenusCode == "CAM") genusSpecial = CAM_SPECIAL;
                  break;
                case "AER":
                  if (TheOrganism.GenusCode == "AER") genusSpecial = AER_SPECIAL;
                  break;
                case "BD-":
                  if (TheOrganism.GenusCode == "BD-") genusSpecial = BD_SPECIAL;
                  break;
                case "PAS":
                  if (TheOrganism.GenusCode == "PAS") genusSpecial = PAS_SPECIAL;
                  break;
                case "PR-":
                  if (TheOrganism.GenusCode == "PR-") genusSpecial = PR_SPECIAL;
                  break;
                case "PRV":
                  if (TheOrganism.GenusCode == "PRV") genusSpecial = PRV_SPECIAL;
                  break;
                case "CI-":
                  if (TheOrganism.GenusCode == "CI-") genusSpecial = CI_SPECIAL;
                  break;
                case "RAO":
                  if (TheOrganism.GenusCode == "RAO") genusSpecial = RAO_SPECIAL;
                  break;
                case "MOR":
                  if (TheOrganism.GenusCode == "MOR") genusSpecial = MOR_SPECIAL;
                  break;
                case "AGT":
                  if (TheOrganism.GenusCode == "AGT") genusSpecial = AGT_SPECIAL;
                  break;
                case "CAR":
                  if (TheOrganism.GenusCode == "CAR") genusSpecial = CAR_SPECIAL;
                  break;
                case "VI-":
                  if (TheOrganism.GenusCode == "VI-") genusSpecial = VI_SPECIAL;
                  break;
                case "BR-":
                  if (TheOrganism.GenusCode == "BR-") genusSpecial = BR_SPECIAL;
                  break;
                case "KIN":
                  if (TheOrganism.GenusCode == "KIN") genusSpecial = KIN_SPECIAL;
                  break;
                case "ACB":
                  if (TheOrganism.GenusCode == "ACB") genusSpecial = ACB_SPECIAL;
                  break;
                case "BCX":
                  // BCX rows match by group membership and flag only the Gram-negative table.
                  if (!TheOrganism.Groups.Contains("BCX"))
                    break;
                  if (!IsPrimaryBreakpointSet(new[] { GRAM_NEGATIVE_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  GRAM_NEGATIVE_SPECIAL[bpType][drugNumber] = true;
                  break;
              }

              if (genusSpecial != null)
              {
                if (!IsPrimaryBreakpointSet(new[] { genusSpecial, SPECIES_B1 }, drugNumber))
                  SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                else
                  AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                             thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                // EBC_SPECIAL_II records that one of these genera supplied a row. The EBC case
                // reads it to hold back its own additional entry.
                if (alsoEnterobacterales)
                  EBC_SPECIAL_II[bpType][drugNumber] = true;
                genusSpecial[bpType][drugNumber] = true;
                GRAM_NEGATIVE_SPECIAL[bpType][drugNumber] = true;
                if (alsoNonFermenter)
                  NFR_SPECIAL[bpType][drugNumber] = true;
                if (alsoEnterobacterales)
                  EBC_SPECIAL[bpType][drugNumber] = true;
              }
            }
          }
          else if (num == OrganismGroups.Anaerobes.TypeValue)
          {
            // Anaerobe codes are compared as stored, without upper-casing, unlike in the
            // Gram-positive and Gram-negative branches.
            string organismCode = thisBreakpoint.OrganismCode ?? "";
            if (organismCode == (OrganismGroups.Anaerobes.Code ?? ""))
            {
              if (!IsPrimaryBreakpointSet(new[] { AN_SPECIAL, SPECIES_B1 }, drugNumber))
                SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
              else
                AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                           thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
              AN_SPECIAL[bpType][drugNumber] = true;
            }
            else
            {
              Dictionary<string, bool[]> genusSpecial = null;
              switch (organismCode)
              {
                // AN- and AN+ rows are handled like the whole anaerobe class and flag only
                // AN_SPECIAL.
                case "AN-":
                case "AN+":
                  if (!IsPrimaryBreakpointSet(new[] { AN_SPECIAL, SPECIES_B1 }, drugNumber))
                    SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                  else
                    AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                               thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                  AN_SPECIAL[bpType][drugNumber] = true;
                  break;
                case "BAC":
                  if (TheOrganism.GenusCode == "BAC") genusSpecial = BAC_SPECIAL;
                  break;
                case "PBI":
                  if (TheOrganism.GenusCode == "PBI") genusSpecial = PBI_SPECIAL;
                  break;
                case "PRT":
                  if (TheOrganism.GenusCode == "PRT") genusSpecial = PRT_SPECIAL;
                  break;
                case "LAC":
                  if (TheOrganism.GenusCode == "LAC") genusSpecial = LAC_SPECIAL;
                  break;
                case "GEM":
                  if (TheOrganism.GenusCode == "GEM") genusSpecial = GEM_SPECIAL;
                  break;
              }

              if (genusSpecial != null)
              {
                if (!IsPrimaryBreakpointSet(new[] { genusSpecial, SPECIES_B1 }, drugNumber))
                  SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
                else
                  AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                             thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
                genusSpecial[bpType][drugNumber] = true;
                // Anaerobe genus rows also flag the class table, so a later class-wide anaerobe
                // row is checked against them.
                AN_SPECIAL[bpType][drugNumber] = true;
              }
            }
          }
          else if (num == OrganismGroups.Fungi.TypeValue)
          {
            // Fungi have only CAN and ASP genus rows and no class-wide row. FUN_SPECIAL is still
            // flagged whenever one of these is taken.
            Dictionary<string, bool[]> genusSpecial = null;
            switch (thisBreakpoint.OrganismCode ?? "")
            {
              case "CAN":
                if (TheOrganism.GenusCode == "CAN") genusSpecial = CAN_SPECIAL;
                break;
              case "ASP":
                if (TheOrganism.GenusCode == "ASP") genusSpecial = ASP_SPECIAL;
                break;
            }

            if (genusSpecial != null)
            {
              if (!IsPrimaryBreakpointSet(new[] { genusSpecial, SPECIES_B1 }, drugNumber))
                SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
              else
                AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                           thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
              genusSpecial[bpType][drugNumber] = true;
              FUN_SPECIAL[bpType][drugNumber] = true;
            }
          }
          else if (num == OrganismGroups.Mycobacteria.TypeValue)
          {
            // Mycobacteria group rows apply to any mycobacterium, since neither genus nor group
            // membership is checked, and no class-wide table is flagged.
            Dictionary<string, bool[]> groupSpecial = null;
            switch (thisBreakpoint.OrganismCode ?? "")
            {
              case "MAX":
                groupSpecial = MAX_SPECIAL;
                break;
              case "MTX":
                groupSpecial = MTX_SPECIAL;
                break;
              case "SGM":
                groupSpecial = SGM_SPECIAL;
                break;
              case "RGM":
                groupSpecial = RGM_SPECIAL;
                break;
            }

            if (groupSpecial != null)
            {
              if (!IsPrimaryBreakpointSet(new[] { groupSpecial, SPECIES_B1 }, drugNumber))
                SetPrimaryBreakpoint(index, NewSpeciesBreakpoints, ref CurrentDrugLocal);
              else
                AppendAdditionalBreakpoint(additionalBreakpointsTemp, drugNumber, thisBreakpoint.LowSpecial, thisBreakpoint.HighSpecial,
                                           thisBreakpoint.IntermediateRange, thisBreakpoint.SDD_Range, thisBreakpoint.SiteOfInfection, thisBreakpoint.Host, thisBreakpoint.BreakpointType);
              groupSpecial[bpType][drugNumber] = true;
            }
          }
        }
      }

      // The index-0 placeholder is added only now, after all removals and appends, so the output
      // keeps the one-based layout. With no extra breakpoints, the result holds only that slot.
      additionalBreakpointsTemp.Insert(0, default(CurrentDrug));
      AdditionalBreakpointsLocal = additionalBreakpointsTemp.ToArray();
    }

    /// <summary>True when any of the given flag tables already marks the drug, for any breakpoint type.</summary>
    private static bool IsPrimaryBreakpointSet(Dictionary<string, bool[]>[] specialTables, int drugNumber)
    {
      return specialTables.Any(table => table.Values.Any(flags => flags[drugNumber]));
    }

    /// <summary>Makes the breakpoint at index the primary one of its drug.</summary>
    private static void SetPrimaryBreakpoint(int index, SpecialBreakpoint[] speciesBreakpoints, ref CurrentDrug[] currentDrugs)
    {
      SpecialBreakpoint bp = speciesBreakpoints[index];
      ref CurrentDrug target = ref currentDrugs[bp.DrugNumber];
      target.LowBreakPoint = bp.LowSpecial;
      target.HighBreakPoint = bp.HighSpecial;
      target.IntermediateRange = bp.IntermediateRange;
      target.SDD_Range = bp.SDD_Range;
      target.SiteOfInfection = bp.SiteOfInfection;
      target.Host = bp.Host;
      target.BreakpointType = bp.BreakpointType;
    }

    /// <summary>Queues a further breakpoint of the drug.</summary>
    private static void AppendAdditionalBreakpoint(List<CurrentDrug> additionalBreakpoints, int drugNumber, float low, float high,
                                                   string intermediateRange, string sddRange, string siteOfInfection, string host, string breakpointType)
    {
      additionalBreakpoints.Add(new CurrentDrug
      {
        DrugNumber = drugNumber,
        LowBreakPoint = low,
        HighBreakPoint = high,
        IntermediateRange = intermediateRange,
        SDD_Range = sddRange,
        SiteOfInfection = siteOfInfection,
        Host = host,
        BreakpointType = breakpointType
      });
    }
  }
}
