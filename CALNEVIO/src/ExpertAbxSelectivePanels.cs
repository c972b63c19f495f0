/*
 * Holds three settings for antibiotic selective reporting panels. A default instance has both
 * flags false and a count of 0, so Initialize must run to get true, true and 2.
 */
namespace CALNEVIO
{
    /// <summary>
    /// Represents the settings for the Antibiotic Selective Reporting Panels results.
    /// </summary>
    internal struct ExpertAbxSelectivePanels
    {
        #region Imperative Methods

        /// <summary>
        /// Resets all properties to their defaults.
        /// </summary>
        public void Initialize()
        {
            this.PrintSecondLineIfResistant = true;
            this.PrintSecondLineIfFirstLineResistant = true;
            this.NumberOfFirstLineResistant = 2;
        }

        #endregion //Imperative Methods

        #region Instance Fields

        public bool PrintSecondLineIfResistant;
        public bool PrintSecondLineIfFirstLineResistant;
        public int NumberOfFirstLineResistant;

        #endregion //Instance Fields
    }
}
