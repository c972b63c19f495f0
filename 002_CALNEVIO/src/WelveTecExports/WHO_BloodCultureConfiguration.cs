using System;
using System.Linq;
using TorroTec;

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

            var bloodCultureFields = new[] { new DataField() };
            if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, DataFieldModules.WHO_BloodCulture, ref bloodCultureFields, false))
            {
                for (int i = 1, loopTo = bloodCultureFields.Length - 1; i <= loopTo; i++)
                {
                    var bloodCultureField = bloodCultureFields[i];
                    // Field names are compared without regard to case, so a field that already
                    // exists is never added twice.
                    if (Globals.s_labDataFields.Skip(1).Any(existingField => existingField.dbName.ToUpperInvariant() == bloodCultureField.dbName.ToUpperInvariant()))
                    {
                        continue;
                    }
                    Globals.s_numLabDataFieldsWithoutAbx += 1;
                    Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
                    Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = bloodCultureField;
                    modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref bloodCultureField.dbName, ref bloodCultureField.dbLength, ref bloodCultureField.dbType, ref bloodCultureField.Description, ref bloodCultureField.Category, ref bloodCultureField.CodeList.DictListType, ref bloodCultureField.CodeList.DictFilePath, ref bloodCultureField.CodeList.DictFileName, ref bloodCultureField.CodeList.DictFieldNameCalnevioCode, ref bloodCultureField.CodeList.DictFieldNameDescription, ref bloodCultureField.Human, ref bloodCultureField.Animal, ref bloodCultureField.Food, ref bloodCultureField.Environment, ref bloodCultureField.IsolateListing);
                }
            }
            return true;
        }
    }
}
