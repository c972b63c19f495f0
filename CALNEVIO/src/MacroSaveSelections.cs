/*
 * Which parts of the current settings are written when an analysis macro is saved.
 */
namespace CALNEVIO
{
    internal struct MacroSaveSelections
    {
        public bool Laboratory;
        public bool DataFiles;
        public bool AnalysisType;
        public bool Organisms;
        public bool Isolates;
        public bool IsolateAlerts;
        public bool Output;
    }
}
