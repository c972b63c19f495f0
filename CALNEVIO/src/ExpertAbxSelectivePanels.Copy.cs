/*
 * Holds three panel-reporting settings; Initialize sets both print flags to true and the
 * first-line resistant count to 2, whereas a default struct holds false and 0.
 */
namespace CALNEVIO
{
    internal struct ExpertAbxSelectivePanels
    {
        public bool PrintSecondLineIfResistant;
        public bool PrintSecondLineIfFirstLineResistant;
        public int NumberOfFirstLineResistant;
        public void Initialize()
        {
            PrintSecondLineIfResistant = true;
            PrintSecondLineIfFirstLineResistant = true;
            NumberOfFirstLineResistant = 2;
        }
    }
}
