using System;
using System.Linq;
using TorroTec;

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

            var prilaLiaFields = new[] { new DataField() };
            if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, DataFieldModules.QUARIVAN_PrilaLia, ref prilaLiaFields, false))
            {
                for (int i = 1, loopTo = prilaLiaFields.Length - 1; i <= loopTo; i++)
                {
                    var prilaLiaField = prilaLiaFields[i];
                    // Field names are compared without regard to case, so a field that already
                    // exists is never added twice.
                    if (Globals.s_labDataFields.Skip(1).Any(existingField => existingField.dbName.ToUpperInvariant() == prilaLiaField.dbName.ToUpperInvariant()))
                    {
                        continue;
                    }
                    Globals.s_numLabDataFieldsWithoutAbx += 1;
                    Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
                    Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = prilaLiaField;
                    modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref prilaLiaField.dbName, ref prilaLiaField.dbLength, ref prilaLiaField.dbType, ref prilaLiaField.Description, ref prilaLiaField.Category, ref prilaLiaField.CodeList.DictListType, ref prilaLiaField.CodeList.DictFilePath, ref prilaLiaField.CodeList.DictFileName, ref prilaLiaField.CodeList.DictFieldNameCalnevioCode, ref prilaLiaField.CodeList.DictFieldNameDescription, ref prilaLiaField.Human, ref prilaLiaField.Animal, ref prilaLiaField.Food, ref prilaLiaField.Environment, ref prilaLiaField.IsolateListing);
                }
            }
            return true;
        }
    }
}
