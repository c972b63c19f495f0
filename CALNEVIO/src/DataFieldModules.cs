/*
 * Modules of the data field list (the MODULE column of FIELDLST.txt): the fields a laboratory of
 * each kind gets.
 */
using System;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// Holds fixed module names for the field list; the private setters mean only this class could
    /// change them.
    /// </summary>
    internal static class DataFieldModules
    {
        public static string Standard { get; private set; } = "CALNEVIO";
        public static string AMRIS { get; private set; } = "AMRIS";
        public static string CaldaTix { get; private set; } = "CALDATIX";
        public static string CALNEVIO_Elretia { get; private set; } = "CALNEVIO-Elretia";
        public static string CYRETIX { get; private set; } = "CYRETIX";
        public static string EARS_Net_CAESAR { get; private set; } = "ECDC TESSy AMR";
        public static string QUARIVAN_HealthyAnimals { get; private set; } = "QUARIVAN-HEALTHY-ANIMALS";
        public static string QUARIVAN_DiseasedAnimals { get; private set; } = "QUARIVAN-DISEASED-ANIMALS";
        public static string QUARIVAN_DiseasedAquaticAnimals { get; private set; } = "QUARIVAN-DISEASED-AQUATIC-ANIMALS";
        public static string QUARIVAN_PrilaLia { get; private set; } = "QUARIVAN-PRILALIA";
        public static string WHO_BloodCulture { get; private set; } = "WHO-BLOOD-CULTURE";
        public static string WHO_GLASS_ESBL_TriCycle { get; private set; } = "WHO-GLASS-ESBL-TRICYCLE";

        /// <summary>
        /// Adds the fields of one module of the field list to the current laboratory.
        /// </summary>
        public static void AddFieldsToLaboratory(string module)
        {
            // A one-element placeholder. ReadModuleFields replaces it through ref, and as with the
            // other field arrays, index 0 is not used as a field.
            var moduleFields = new[] { new DataField() };
            // Nothing is added when ReadModuleFields returns false.
            if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, module, ref moduleFields, false))
            {
                // The upper bound is computed once from the array as filled; the loop starts at 1
                // to skip slot 0.
                for (int i = 1, loopTo = moduleFields.Length - 1; i <= loopTo; i++)
                {
                    var moduleField = moduleFields[i];
                    // Field names are compared without regard to case, so a field that already
                    // exists is never added twice.
                    if (Globals.s_labDataFields.Skip(1).Any(existingField => existingField.dbName.ToUpperInvariant() == moduleField.dbName.ToUpperInvariant()))
                    {
                        continue;
                    }
                    // The count goes up first and the array is resized to count + 1 so that slot 0
                    // stays unused. The new field then goes into the new last slot.
                    Globals.s_numLabDataFieldsWithoutAbx += 1;
                    Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
                    Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = moduleField;
                    // DefineDataField is given the new field's position and the module field's own
                    // properties, all passed by ref.
                    modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref moduleField.dbName, ref moduleField.dbLength, ref moduleField.dbType, ref moduleField.Description, ref moduleField.Category, ref moduleField.CodeList.DictListType, ref moduleField.CodeList.DictFilePath, ref moduleField.CodeList.DictFileName, ref moduleField.CodeList.DictFieldNameCalnevioCode, ref moduleField.CodeList.DictFieldNameDescription, ref moduleField.Human, ref moduleField.Animal, ref moduleField.Food, ref moduleField.Environment, ref moduleField.IsolateListing);
                }
            }
        }
    }
}
