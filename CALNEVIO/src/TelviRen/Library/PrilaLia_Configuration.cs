namespace CALNEVIO.TelviRen.Library
{
    /// <summary>
    /// The QUARIVAN PrilaLia laboratory: an animal laboratory with the data fields the PrilaLia
    /// export reads (the QUARIVAN-PRILALIA module of the field list).
    /// </summary>
    public class PrilaLia_Configuration
    {
        public static bool CreateUpdateLabPrilaLia()
        {
            // The other laboratory kinds already set stay set.
            Globals.Laboratory.AnimalLab = true;

            DataFieldModules.AddFieldsToLaboratory(DataFieldModules.QUARIVAN_PrilaLia);
            return true;
        }
    }
}
