/*
 * The interpretation engine settings an analysis runs with (a copy of the laboratory's).
 */
namespace CALNEVIO
{
    internal partial struct AnalysisOptions
    {
        public AMR_Engine.InterpretationConfiguration AMR_EngineConfig;
    }
}
