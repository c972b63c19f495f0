/*
 * Groups five text fields for one location; Initialize sets them all to string.Empty, since a
 * default struct leaves every string field null.
 */
namespace CALNEVIO
{
    // Structure to hold facility information
    internal struct Location
    {
        public string LocationCode;
        public string LocationName;
        public string LocationInstitution;
        public string PatientDepartment;
        public string LocationType;
        public void Initialize()
        {
            LocationCode = string.Empty;
            LocationName = string.Empty;
            LocationInstitution = string.Empty;
            PatientDepartment = string.Empty;
            LocationType = string.Empty;
        }
    }
}
