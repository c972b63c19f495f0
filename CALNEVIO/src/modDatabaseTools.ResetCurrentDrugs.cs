/*
 * Starts the current drugs of one organism afresh and gathers the interpretation engine's breakpoints
 * that apply to it; ExceptionLoop then picks the primary and additional breakpoints from them.
 */
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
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
    /// Replaces CurrentDrugLocal with one entry per drug of DrugLocal (index 0 unused), holding the drug's
    /// default breakpoints for TheOrganism. With the interpretation engine, returns the engine's breakpoints
    /// (of the configured guideline year) and the laboratory's user-defined ones whose organism code, at the
    /// level its ORGANISM_CODE_TYPE names, is the organism's, for the drugs of DrugLocal; without it, an empty list.
    /// </summary>
    public static List<Breakpoint> ResetCurrentDrugs(Organism TheOrganism, Drug[] DrugLocal, ref CurrentDrug[] CurrentDrugLocal,
      bool useInterpretationEngine, InterpretationConfiguration interpretationConfig)
    {
      // Whether a drug is in the data file belongs to the file, not to the organism: it is kept
      CurrentDrug[] previousDrugs = CurrentDrugLocal;
      CurrentDrugLocal = new CurrentDrug[Information.UBound(DrugLocal, 1) + 1];
      for (int i = 1; i <= Information.UBound(DrugLocal, 1); i++)
      {
        CurrentDrugLocal[i].DrugFoundInFile = previousDrugs != null && i < previousDrugs.Length && previousDrugs[i].DrugFoundInFile;
        CurrentDrugLocal[i].DrugNumber = i;
        CurrentDrugLocal[i].CurrentOrganism = TheOrganism.Code;
        CurrentDrugLocal[i].LowBreakPoint = DrugLocal[i].LowBreakpointDefault;
        CurrentDrugLocal[i].HighBreakPoint = DrugLocal[i].HighBreakpointDefault;
        CurrentDrugLocal[i].BreakpointType = string.Empty;
        CurrentDrugLocal[i].TestResultString = string.Empty;
        CurrentDrugLocal[i].TestInterpretationRaw = string.Empty;
        CurrentDrugLocal[i].TestInterpretationExpert = string.Empty;
      }

      var relevantBreakpoints = new List<Breakpoint>();
      if (!useInterpretationEngine || interpretationConfig == null)
        return relevantBreakpoints;

      var engineOrganism = AMR_Engine.Organism.AllOrganisms.FirstOrDefault(o => o.CALNEVIO_ORG_CODE == TheOrganism.Code);
      if (engineOrganism == null)
        return relevantBreakpoints;

      // Only breakpoints of the drugs given (an MIC row also for the drug's Etest code): ExceptionLoop looks each up by its code.
      var drugCodes = new HashSet<string>(DrugLocal.Skip(1).Select(drug => drug.DrugCodeComplete));
      bool appliesToOrganism(Breakpoint bp) =>
        (drugCodes.Contains(bp.CALNEVIO_TEST) || bp.TEST_METHOD == "MIC" && drugCodes.Contains(bp.CALNEVIO_TEST.Substring(0, bp.CALNEVIO_TEST.Length - 1) + "E"))
        && (typeof(AMR_Engine.Organism).GetProperty(bp.ORGANISM_CODE_TYPE)?.GetValue(engineOrganism) as string) == bp.ORGANISM_CODE
        && !(interpretationConfig.DisabledSitesOfInfection?.Contains(bp.SITE_OF_INFECTION) ?? false);

      relevantBreakpoints.AddRange(Breakpoint.Breakpoints.Where(bp => bp.YEAR == interpretationConfig.GuidelineYear && appliesToOrganism(bp)));
      relevantBreakpoints.AddRange((interpretationConfig.UserDefinedBreakpoints ?? new List<Breakpoint>()).Where(appliesToOrganism));
      return relevantBreakpoints;
    }
  }
}
