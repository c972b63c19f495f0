/*
 * Holds one row of the location table as five strings. A default instance has all of them null, so
 * Initialize sets each to an empty string before the fields are filled or read.
 */
namespace CALNEVIO
{
    /// <summary>
    /// Location table in configuration database.
    /// </summary>
    internal struct Location
    {
        #region Instance Fields

        public string LocationCode;
        public string LocationName;
        public string LocationInstitution;
        public string PatientDepartment;
        public string LocationType;

        #endregion //Instance Fields

        #region Imperative Methods

        /// <summary>
        /// Resets all properties to their defaults.
        /// </summary>
        public void Initialize()
        {
            this.LocationCode = string.Empty;
            this.LocationName = string.Empty;
            this.LocationInstitution = string.Empty;
            this.PatientDepartment = string.Empty;
            this.LocationType = string.Empty;
        }

        #endregion //Imperative Methods
    }
}
