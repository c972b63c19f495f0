namespace CALNEVIO.WelveTecExports
{
    /// <summary>
    /// The WHO blood-culture study (GLASS-Fungi) laboratory: a human laboratory with the data
    /// fields the WHO_FUNGAL export reads beyond the standard ones (the WHO-BLOOD-CULTURE module of
    /// the field list).
    /// </summary>
    public class WHO_BloodCultureConfiguration
    {
        public static bool CreateUpdateLabWhoBloodCulture()
        {
            // The other laboratory kinds already set stay set.
            Globals.Laboratory.HumanLab = true;

            DataFieldModules.AddFieldsToLaboratory(DataFieldModules.WHO_BloodCulture);
            return true;
        }
    }
}
