/*
 * Looks up a location (ward) code in the laboratory's location list.
 */
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    static partial class modDatabaseTools
    {
        /// <summary>
        /// Finds TheLocationCode in Globals.s_locations (ignoring case) and returns its name in
        /// TheLocationName and its institution, location type and department. A code not in the list
        /// gives the code itself as the name and empty other outputs.
        /// </summary>
        public static void MatchLocationCode(ref string TheLocationCode, ref string TheLocationName, ref string TheInstitution,
            ref string TheLocationType, ref string TheDepartment)
        {
            TheLocationName = TheLocationCode;
            TheInstitution = string.Empty;
            TheLocationType = string.Empty;
            TheDepartment = string.Empty;
            if (Globals.s_locations == null)
                return;

            for (int i = 1; i <= Information.UBound(Globals.s_locations, 1); i++)
            {
                if (string.Equals(Globals.s_locations[i].LocationCode, TheLocationCode, System.StringComparison.OrdinalIgnoreCase))
                {
                    TheLocationName = Globals.s_locations[i].LocationName;
                    TheInstitution = Globals.s_locations[i].LocationInstitution;
                    TheLocationType = Globals.s_locations[i].LocationType;
                    TheDepartment = Globals.s_locations[i].PatientDepartment;
                    return;
                }
            }
        }
    }
}
