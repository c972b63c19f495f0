/*
 * Configures the QUARIVAN import layout entirely through shared state in Globals. Standard entries
 * of BacLinkFields, found through the indexes in Globals.FieldNumber, receive spreadsheet header
 * names, and the coded ones also get a code list and a code dictionary that are written out with
 * CodeFileLibrary.SaveUserCodesToTempFile. BacLinkFields is then extended in place, and
 * DefineBacLinkField fills the new tail using a running index that PlusPlus advances so that each
 * call lands on the next free slot. Finally ImportFileDrugs is replaced by a new array of header
 * and drug code pairs. Every coded field follows the same order: build the list, build the
 * dictionary, store both on the field, then save both.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.FileIO;
using System;
using System.Windows.Forms;
using TorroTec;
using static BacLink.modDatabaseRoutines;

namespace BacLink
{
    static partial class ImportRoutines
    {
        private partial class FileFormatDefaultConfigurations
        {
            /// <summary>
            /// Default import layout for the QUARIVAN veterinary surveillance spreadsheet. It names the
            /// spreadsheet columns that feed the standard fields, appends 40 extra veterinary
            /// fields, and lists the antimicrobial result columns with their drug codes. Each call
            /// rebuilds this state by assigning into Globals rather than merging with earlier
            /// settings.
            /// </summary>
            public static void QUARIVAN()
            {
                // iFld holds the positions of the standard fields inside Globals.BacLinkFields.
                // Every assignment up to the resize indexes the array through it, so those entries
                // must already exist when this method runs.
                Type_StandardFields iFld = Globals.FieldNumber;

                // Each LocalFieldName set below is the spreadsheet column header that feeds that
                // standard field. For the fields that only get a header, no other setting of the
                // entry is touched here.
                Globals.BacLinkFields[iFld.PatientNumber].ImportField.LocalFieldName = "Identification number";

                Globals.BacLinkFields[iFld.Country].ImportField.LocalFieldName = "COUNTRY";

                // Header strings keep the spreadsheet's own capitalisation, so upper-case names
                // such as LOCATION sit beside title-case ones such as Age.
                Globals.BacLinkFields[iFld.Location].ImportField.LocalFieldName = "LOCATION";
                // The "(Dropdown)" suffix is part of the header text. Location type is one of the
                // three standard fields that also receive a code list and a code dictionary here.
                Globals.BacLinkFields[iFld.LocationType].ImportField.LocalFieldName = "LOCATION TYPE (Dropdown)";
                // Builds the code list from the QUARIVAN location-type list, filed under the
                // WardType field name and the LocationType index, and stores it on the export side
                // of the field. The trailing true is passed in every CreateCodeListDictInfo call
                // in this method.
                Globals.BacLinkFields[iFld.LocationType].ExportField.CodeList = CreateCodeListDictInfo(TorroTec.CommonFields.Location.WardType, iFld.LocationType, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.LocationType, true);
                // The save reads the field's export dbName and the CodeList assigned on the line
                // above, so it must run after that assignment. Each save call gets its own new
                // one-element DictionaryInfoEntry array.
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, Globals.BacLinkFields[iFld.LocationType].ExportField.dbName, Globals.BacLinkFields[iFld.LocationType].ExportField.CodeList, new DictionaryInfoEntry[1]);
                // Same steps as the code list above, but in CodeDictionary mode and with the QUARIVAN
                // dictionary values.
                Globals.BacLinkFields[iFld.LocationType].ExportField.CodeDictionary = CreateCodeListDictInfo(TorroTec.CommonFields.Location.WardType, iFld.LocationType, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.LocationType, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, Globals.BacLinkFields[iFld.LocationType].ExportField.dbName, Globals.BacLinkFields[iFld.LocationType].ExportField.CodeDictionary, new DictionaryInfoEntry[1]);

                Globals.BacLinkFields[iFld.Age].ImportField.LocalFieldName = "Age";
                // Age category repeats the four location-type steps, but its list and dictionary
                // come from the PatientType entries and are filed under the Origin.PatientType
                // field name.
                Globals.BacLinkFields[iFld.AgeCategory].ImportField.LocalFieldName = "Age category (Dropdown)";
                Globals.BacLinkFields[iFld.AgeCategory].ExportField.CodeList = CreateCodeListDictInfo(TorroTec.CommonFields.Origin.PatientType, iFld.AgeCategory, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.PatientType, true);
                // As with location type, this save must follow the CodeList assignment above it,
                // because it passes the value that assignment just stored.
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, Globals.BacLinkFields[iFld.AgeCategory].ExportField.dbName, Globals.BacLinkFields[iFld.AgeCategory].ExportField.CodeList, new DictionaryInfoEntry[1]);
                Globals.BacLinkFields[iFld.AgeCategory].ExportField.CodeDictionary = CreateCodeListDictInfo(TorroTec.CommonFields.Origin.PatientType, iFld.AgeCategory, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.PatientType, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, Globals.BacLinkFields[iFld.AgeCategory].ExportField.dbName, Globals.BacLinkFields[iFld.AgeCategory].ExportField.CodeDictionary, new DictionaryInfoEntry[1]);

                Globals.BacLinkFields[iFld.Sex].ImportField.LocalFieldName = "Sex";


                Globals.BacLinkFields[iFld.SpecimenDate].ImportField.LocalFieldName = "Specimen date";
                // Specimen reason repeats the pattern using the Specimen.Reason name and the
                // QUARIVAN SpecimenReason list and dictionary, in the same list, save, dictionary,
                // save order.
                Globals.BacLinkFields[iFld.SpecimenReason].ImportField.LocalFieldName = "Reason (Dropdown)";
                Globals.BacLinkFields[iFld.SpecimenReason].ExportField.CodeList = CreateCodeListDictInfo(TorroTec.CommonFields.Specimen.Reason, iFld.SpecimenReason, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.SpecimenReason, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, Globals.BacLinkFields[iFld.SpecimenReason].ExportField.dbName, Globals.BacLinkFields[iFld.SpecimenReason].ExportField.CodeList, new DictionaryInfoEntry[1]);
                Globals.BacLinkFields[iFld.SpecimenReason].ExportField.CodeDictionary = CreateCodeListDictInfo(TorroTec.CommonFields.Specimen.Reason, iFld.SpecimenReason, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.SpecimenReason, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, Globals.BacLinkFields[iFld.SpecimenReason].ExportField.dbName, Globals.BacLinkFields[iFld.SpecimenReason].ExportField.CodeDictionary, new DictionaryInfoEntry[1]);

                Globals.BacLinkFields[iFld.SpecimenType].ImportField.LocalFieldName = "Specimen type";
                Globals.BacLinkFields[iFld.SpecimenNumber].ImportField.LocalFieldName = "SPECIMEN NUMBER";
                Globals.BacLinkFields[iFld.Laboratory].ImportField.LocalFieldName = "LABORATORY";

                // Organism and serotype only get headers here, with no code list or dictionary
                // attached in this method.
                Globals.BacLinkFields[iFld.Organism].ImportField.LocalFieldName = "ORGANISM";
                Globals.BacLinkFields[iFld.Serotype].ImportField.LocalFieldName = "Serotype";


                // Although its header carries "(Dropdown)", the test method field only gets its
                // header here and no code list or dictionary.
                Globals.BacLinkFields[iFld.TestMethod].ImportField.LocalFieldName = "AST METHOD (Dropdown)";
                Globals.BacLinkFields[iFld.IsolateNumber].ImportField.LocalFieldName = "ISOL_NUM";


                // Both values stay at their default and are passed by reference to every plain
                // text field below. Because they are shared by ref, any change DefineBacLinkField
                // made to a ref argument would carry over to each later field that uses them.
                DictionaryInfo noCodeList = default(DictionaryInfo);
                DictionaryInfo noCodeDictionary = default(DictionaryInfo);

                // i starts at the last existing index. For the 40 new slots to be filled exactly,
                // the successive PlusPlus(ref i) calls must return the old Length, then Length +
                // 1, and so on up to Length + 39.
                int i = Globals.BacLinkFields.Length - 1;
                // Array.Resize keeps the existing entries and adds 40 default ones at the end. For
                // example, with 60 fields before the call, i is 59, the new length is 100 and the
                // new indexes run from 60 to 99. The 40 must equal the number of
                // DefineBacLinkField calls below: one call too many indexes past the end and
                // throws IndexOutOfRangeException, and one too few leaves a default entry at the
                // end.
                Array.Resize(ref Globals.BacLinkFields, i + 40 + 1);

                // For the plain text fields, the first string is the spreadsheet header, as in the
                // LocalFieldName values above. The third string is the stored name, which coded
                // fields also pass to SaveUserCodesToTempFile. Each plain field uses TEXT, width
                // 100, an empty format string and the shared empty list and dictionary.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "State", "State", "STATE", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "province", "Province", "PROVINCE", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "city", "City", "CITY", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "district", "District", "DISTRICT", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                // Here the header "local administrative unit" differs from the stored name REGION,
                // so the column is read under its spreadsheet heading but kept as region.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "local administrative unit", "Region", "REGION", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Village", "Village", "VILLAGE", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // The index is reserved before the field exists because CreateCodeListDictInfo
                // needs it. The list and dictionary are therefore built first and handed to
                // DefineBacLinkField by reference.
                int speciesField = PlusPlus(ref i);
                DictionaryInfo WorkingDictInfo = CreateCodeListDictInfo(TorroTec.VetFields.AnimalSpecies, speciesField, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.AnimalSpecies, true);
                DictionaryInfo WorkingValuesDictInfo = CreateCodeListDictInfo(TorroTec.VetFields.AnimalSpecies, speciesField, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.AnimalSpecies, true);
                // speciesField is the slot just reserved, so this call fills that slot and not a
                // later one. TorroTec.VetFields.AnimalSpecies is also the name both saves below
                // use.
                DefineBacLinkField(speciesField, ref Globals.BacLinkFields, "SPECIES (Dropdown)", "Animal species", TorroTec.VetFields.AnimalSpecies, "TEXT", 100, string.Empty, ref WorkingDictInfo, ref WorkingValuesDictInfo, true, true);
                // The saves run after DefineBacLinkField, so the BacLinkFields array passed to
                // them already contains the species entry.
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, TorroTec.VetFields.AnimalSpecies, WorkingDictInfo, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, TorroTec.VetFields.AnimalSpecies, WorkingValuesDictInfo, new DictionaryInfoEntry[1]);

                // Animal type follows the species steps, with the header "Animal type (Dropdown)"
                // and the display text "Animal use".
                int animalTypeField = PlusPlus(ref i);
                DictionaryInfo WorkingDictInfo1 = CreateCodeListDictInfo(TorroTec.VetFields.AnimalType, animalTypeField, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.AnimalType, true);
                DictionaryInfo WorkingValuesDictInfo1 = CreateCodeListDictInfo("ANIM_TYPE", animalTypeField, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.AnimalType, true);
                DefineBacLinkField(animalTypeField, ref Globals.BacLinkFields, "Animal type (Dropdown)", "Animal use", TorroTec.VetFields.AnimalType, "TEXT", 100, string.Empty, ref WorkingDictInfo1, ref WorkingValuesDictInfo1, true, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, TorroTec.VetFields.AnimalType, WorkingDictInfo1, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, TorroTec.VetFields.AnimalType, WorkingValuesDictInfo1, new DictionaryInfoEntry[1]);

                // Breed and funding source are plain text fields, so they take the next two slots
                // through PlusPlus directly, with no reserved index variable.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Breed", "Breed", "BREED", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Funding source", "Funding source", "FUNDINGSRC", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // Market category uses the same order: reserve the index, build the list and
                // dictionary, define the field, then save both. Variables such as wdi121 each hold
                // one pair and are not reused for other fields.
                int marketCategoryField = PlusPlus(ref i);
                DictionaryInfo wdi121 = CreateCodeListDictInfo(TorroTec.VetFields.MarketCategory, marketCategoryField, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.MarketCategory, true);
                DictionaryInfo wdi221 = CreateCodeListDictInfo(TorroTec.VetFields.MarketCategory, marketCategoryField, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.MarketCategory, true);
                DefineBacLinkField(marketCategoryField, ref Globals.BacLinkFields, "Market category (Dropdown)", "Market category", TorroTec.VetFields.MarketCategory, "TEXT", 100, String.Empty, ref wdi121, ref wdi221, true, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, TorroTec.VetFields.MarketCategory, wdi121, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, TorroTec.VetFields.MarketCategory, wdi221, new DictionaryInfoEntry[1]);

                // The "Farm owner" column is stored under the name CLIENT.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Farm owner", "Client", "CLIENT", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Country soruce (If imported)", "Country of origin", "COUNTRYSRC", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Farm number", "Farm number", "FARM_NUM", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Farm size", "Farm size", "FARM_SIZE", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // Farm type takes its name from the common Location.FarmType constant for the
                // list, dictionary, field and both saves, rather than a VetFields name.
                int farmTypeField = PlusPlus(ref i);
                DictionaryInfo wdi1212 = CreateCodeListDictInfo(TorroTec.CommonFields.Location.FarmType, farmTypeField, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.FarmType, true);
                DictionaryInfo wdi2212 = CreateCodeListDictInfo(TorroTec.CommonFields.Location.FarmType, farmTypeField, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.FarmType, true);
                DefineBacLinkField(farmTypeField, ref Globals.BacLinkFields, "Farming production type (Dropdown)", "Farm type", TorroTec.CommonFields.Location.FarmType, "TEXT", 100, String.Empty, ref wdi1212, ref wdi2212, true, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, TorroTec.CommonFields.Location.FarmType, wdi1212, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, TorroTec.CommonFields.Location.FarmType, wdi2212, new DictionaryInfoEntry[1]);

                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Collected by", "Collected by", "COLL_BY", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                // Pooled sampling is a plain field with no codes, but its stored name comes from
                // TorroTec.CommonFields.Specimen.PooledSampling rather than a literal.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Pooled sampling", "Pooled sampling", TorroTec.CommonFields.Specimen.PooledSampling, "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // From here on, coded fields use literal stored names such as ISOPRIMEDI. The same
                // literal is passed separately to CreateCodeListDictInfo twice, to
                // DefineBacLinkField and to both saves, so a renamed field needs all five strings
                // changed together.
                int primaryMediumField = PlusPlus(ref i);
                DictionaryInfo wdi1213 = CreateCodeListDictInfo("ISOPRIMEDI", primaryMediumField, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.IsolationPrimaryMedium, true);
                DictionaryInfo wdi2213 = CreateCodeListDictInfo("ISOPRIMEDI", primaryMediumField, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.IsolationPrimaryMedium, true);
                DefineBacLinkField(primaryMediumField, ref Globals.BacLinkFields, "Media used_primary _isolation (Dropdown)", "Isolation - Primary medium", "ISOPRIMEDI", "TEXT", 100, String.Empty, ref wdi1213, ref wdi2213, true, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, "ISOPRIMEDI", wdi1213, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, "ISOPRIMEDI", wdi2213, new DictionaryInfoEntry[1]);

                // The escaped quotes keep the word "other" and the trailing colon inside one
                // string that matches the full column heading.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "If \"other\" media is used for primary isolation, please specify here:", "Isolation - Other media", "ISOOTHMEDI", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Storage location", "Storage location", "STORAGELOC", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Storage number", "Storage number", "STORAGENUM", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                // The "Media used_AST" column is stored as ASTMEDIA, separate from the
                // primary-isolation medium above.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Media used_AST", "Antimicrobials - Media", "ASTMEDIA", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // Health status is a coded field stored under the literal HEALTH_STS, with the
                // upper-case spreadsheet header "HEALTH STATUS".
                int healthStatusField = PlusPlus(ref i);
                DictionaryInfo wdi1214 = CreateCodeListDictInfo("HEALTH_STS", healthStatusField, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.HealthStatus, true);
                DictionaryInfo wdi2214 = CreateCodeListDictInfo("HEALTH_STS", healthStatusField, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.HealthStatus, true);
                DefineBacLinkField(healthStatusField, ref Globals.BacLinkFields, "HEALTH STATUS", "Health status", "HEALTH_STS", "TEXT", 100, String.Empty, ref wdi1214, ref wdi2214, true, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, "HEALTH_STS", wdi1214, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, "HEALTH_STS", wdi2214, new DictionaryInfoEntry[1]);

                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Raising system", "Raising system", "RAISINGSYS", "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // Specimen quality keeps the same header and display text and is coded under
                // SPEC_QUAL.
                int specimenQualityField = PlusPlus(ref i);
                DictionaryInfo wdi1215 = CreateCodeListDictInfo("SPEC_QUAL", specimenQualityField, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.SpecimenQuality, true);
                DictionaryInfo wdi2215 = CreateCodeListDictInfo("SPEC_QUAL", specimenQualityField, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.SpecimenQuality, true);
                DefineBacLinkField(specimenQualityField, ref Globals.BacLinkFields, "Specimen quality", "Specimen quality", "SPEC_QUAL", "TEXT", 100, String.Empty, ref wdi1215, ref wdi2215, true, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, "SPEC_QUAL", wdi1215, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, "SPEC_QUAL", wdi2215, new DictionaryInfoEntry[1]);

                // Transport conditions are coded under TRANS_COND, and the display text spells out
                // "laboratory" where the header says "LAB".
                int transportField = PlusPlus(ref i);
                DictionaryInfo wdi1216 = CreateCodeListDictInfo("TRANS_COND", transportField, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.TransportConditions, true);
                DictionaryInfo wdi2216 = CreateCodeListDictInfo("TRANS_COND", transportField, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.TransportConditions, true);
                DefineBacLinkField(transportField, ref Globals.BacLinkFields, "TRANSPORT CONDITIONS TO THE LAB", "Transport conditions to the laboratory", "TRANS_COND", "TEXT", 100, String.Empty, ref wdi1216, ref wdi2216, true, true);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, "TRANS_COND", wdi1216, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, "TRANS_COND", wdi2216, new DictionaryInfoEntry[1]);

                // Counts such as the number of specimens, and the animal counts further down, are
                // declared as TEXT with width 100 like the other plain fields, not as a numeric
                // type.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Number of specimens", "Number of specimens", "NUM_SPECS", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Genotype", "Genotype", "GENOTYPE", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Incubation temperature - isolation", "Isolation - Incubation temperature", "ISOINCTEMP", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Other culture conditions - isolation", "Isolation - Other conditions", "ISOOTHCOND", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Enrichment", "Isolation - Enrichment", "ISOENRICH", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                // This is the only DATE field. The "Isolation date" column is stored as
                // ASTTSTDATE, with 8 where the others have 100, and "D/M/Y" in the format position
                // that every other field leaves empty.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Isolation date", "Antimicrobials - Test date", "ASTTSTDATE", "DATE", 8, "D/M/Y", ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "INCUBATION TEMPERATURE - AST", "Antimicrobials - Incubation temperature", "ASTINCTEMP", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "OTHER CULTURE CONDITIONS - AST", "Antimicrobials - Other conditions", "ASTOTHCOND", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // Long upper-case headers are still passed whole, including the slash and the
                // space after it.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "HISTORY OF TREATMENT/ ANTIMICROBIAL USE AT TIME OF COLLECTION", "Antimicrobial use", "ABX_USE", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "SUSPECTED DISEASE SYNDROME", "Suspected disease", "DIS_SUSP", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Number of animals at risk", "Number of animals at risk", "NUM_AN_RSK", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "Number of animals affected", "Number of animals affected", "NUM_AN_AFF", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // Water type is the 40th and last appended field. In the earlier example it lands
                // at index 99, the final slot created by the resize.
                DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "WATER TYPE", "Water type", "WATER_TYPE", "TEXT", 100, String.Empty, ref noCodeList, ref noCodeDictionary, true, true);

                // The array is replaced rather than resized, so drug entries from earlier settings
                // are dropped. Its 22 slots hold 21 drugs: if PlusPlus increments before
                // returning, as the field code above needs, the entries fill indexes 1 to 21 and
                // index 0 stays default.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[22];
                // Starting ii at 0 makes the first PlusPlus(ref ii) yield 1. Each following pair
                // of lines relies on ii still holding that index when the drug code is written.
                int ii = 0;

                // DrugResultField is the spreadsheet header, so its spacing (often two spaces
                // before the parenthesis) must be copied exactly. DrugCalnevioCode is the standard
                // code for the drug.
                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "AMP  (MIC or Zone)";
                // This line reads ii directly, so it must stay right after the header assignment
                // it pairs with. Any other PlusPlus(ref ii) call placed between the two would
                // attach the code to the next entry.
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "AMP";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "AZM  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "AZM";

                // The CTX, CAZ, CHL, CIP and CLI headers, and STR further down, have a single
                // space before the parenthesis. They are kept as written because the text has to
                // match the column header.
                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "CTX (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "CTX";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "CAZ (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "CAZ";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "CHL (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "CHL";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "CIP (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "CIP";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "CLI (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "CLI";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "COL  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "COL";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "ERY  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "ERY";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "GEN  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "GEN";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "LNZ  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "LNZ";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "MER  (MIC or Zone)";
                // The header says MER but the stored drug code is MEM. The two values are set
                // independently, so the header text and the code need not agree.
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "MEM";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "NAL  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "NAL";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "QDA  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "QDA";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "STR (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "STR";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "SMX  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "SMX";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "TEC  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "TEC";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "TCY  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "TCY";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "TGC  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "TGC";

                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "TMP  (MIC or Zone)";
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "TMP";

                // This header has a single space and no opening parenthesis. Because it must match
                // the spreadsheet heading, it does not follow the pattern of the other entries.
                Globals.ImportFileDrugs[PlusPlus(ref ii)].DrugResultField = "VAN MIC or Zone)";
                // VAN is the 21st drug and fills index 21, the last slot of the array. Adding
                // another drug means raising the array size given above.
                Globals.ImportFileDrugs[ii].DrugCalnevioCode = "VAN";

            }
        }
    }
}
