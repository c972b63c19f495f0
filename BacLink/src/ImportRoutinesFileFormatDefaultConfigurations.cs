/*
 * Fills in the shared import field table for five lab export layouts. Each method writes source
 * column names into Globals.BacLinkFields at the slots named by Globals.FieldNumber. Some methods
 * also set field lengths and display or export flags there. Some then enlarge the table and add
 * layout-specific extra fields through modDatabaseRoutines.DefineBacLinkField. Every method
 * replaces Globals.ImportFileDrugs; four put one entry at index 1, and both arrays leave index 0
 * out of their counts. SILAB_Excel first deletes several standard fields, so it must refresh the
 * standard field indices before it reads Globals.FieldNumber.
 */
using System;
using System.Collections.Generic;

using System.IO;
using System.Linq;

using System.Windows.Forms;

using BacLink.SILAB_CodeListsAndDictionaries;

using TorroTec;

namespace BacLink
{
  internal static partial class ImportRoutines
  {

    #region File format default configurations

    private partial class FileFormatDefaultConfigurations
    {

      #region LDR

      /// <summary>
      /// Maps the standard fields to the LDR column headers and sets up one drug column triple. It
      /// adds no extra fields, so the table keeps its size.
      /// </summary>
      public static void OpenLDR()
      {
        // NrFields is the highest usable index, because slot 0 is left out of the count; a table
        // of 40 entries gives 39.
        int NrFields = Globals.BacLinkFields.Length - 1;
        // Zero extra fields for this layout; the resize below adds this many slots.
        int ImportNrDictionaryFields = 0;
        // Local copy of the standard field indices. These index Globals.BacLinkFields directly, so
        // they must match the table's current layout or the assignments below land on the wrong
        // fields.
        Type_StandardFields FieldNumber = Globals.FieldNumber;

        Globals.BacLinkFields[FieldNumber.Laboratory].ImportField.LocalFieldName = "TestingFacilityCode";
        Globals.BacLinkFields[FieldNumber.Institution].ImportField.LocalFieldName = "RequestingFacilityCode";
        Globals.BacLinkFields[FieldNumber.Location].ImportField.LocalFieldName = "LIMSPointOfCareDesc";

        // The import length and the export dbLength are both set to 20, so a patient ID read at
        // full length has a matching export width.
        Globals.BacLinkFields[FieldNumber.PatientNumber].ImportField.LocalFieldLength = 20;
        Globals.BacLinkFields[FieldNumber.PatientNumber].ExportField.dbLength = 20;
        Globals.BacLinkFields[FieldNumber.PatientNumber].ImportField.LocalFieldName = "EncryptedPatientID";
        Globals.BacLinkFields[FieldNumber.Age].ImportField.LocalFieldName = "AgeInYears";
        Globals.BacLinkFields[FieldNumber.Sex].ImportField.LocalFieldName = "HL7SexCode";
        Globals.BacLinkFields[FieldNumber.Country].ImportField.LocalFieldName = "CountryCode";

        Globals.BacLinkFields[FieldNumber.SpecimenNumber].ImportField.LocalFieldName = "RequestID";
        Globals.BacLinkFields[FieldNumber.SpecimenDate].ImportField.LocalFieldName = "SpecimenDateTime";
        Globals.BacLinkFields[FieldNumber.SpecimenType].ImportField.LocalFieldName = "LISMSSpecimenDesc";
        // Organism and OrganismOriginal are both fed from the one ORGANISM column.
        Globals.BacLinkFields[FieldNumber.Organism].ImportField.LocalFieldName = "ORGANISM";
        Globals.BacLinkFields[FieldNumber.OrganismOriginal].ImportField.LocalFieldName = "ORGANISM";
        Globals.BacLinkFields[FieldNumber.TestMethod].ImportField.LocalFieldName = "Methodology";

        // With ImportNrDictionaryFields at 0 the new size is NrFields + 1, which equals the
        // current length, so nothing changes: 40 entries resize to 40. The call only has an effect
        // once the extra-field count is raised above 0.
        Array.Resize(ref Globals.BacLinkFields, NrFields + ImportNrDictionaryFields + 1);

        // A two-slot array keeps the one drug mapping at index 1 and leaves index 0 at its
        // default. The array is built new, so any drug mapping from a layout set up earlier is
        // dropped.
        Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
        Type_ImportAntibioticFields AddDrug = new Type_ImportAntibioticFields();
        AddDrug.DrugNameField = "LIMSSubstanceName";
        AddDrug.DrugResultField = "ASTValue";
        AddDrug.DrugQualResultField = "ASTResult";
        AddDrug.DrugTestMethod = -1;
        // Stored only after all three column names are set. The entry names the columns that hold
        // the drug name, the result value and the interpretive result on each row.
        Globals.ImportFileDrugs[1] = AddDrug;

      }

      #endregion

      #region Lab log book

      /// <summary>
      /// Same pattern as OpenLDR for a lab log book layout with French column headers. It also maps
      /// location type, full name, date of birth, admission date and an isolate number. It adds no
      /// extra fields.
      /// </summary>
      public static void LabBook()
      {
        // Highest usable index, with slot 0 left out of the count.
        int NrFields = Globals.BacLinkFields.Length - 1;
        int ImportNrDictionaryFields = 0;
        Type_StandardFields FieldNumber = Globals.FieldNumber;

        Globals.BacLinkFields[FieldNumber.Laboratory].ImportField.LocalFieldName = "Laboratoire";

        // Patient number import and export lengths are set together to 20.
        Globals.BacLinkFields[FieldNumber.PatientNumber].ImportField.LocalFieldLength = 20;
        Globals.BacLinkFields[FieldNumber.PatientNumber].ExportField.dbLength = 20;
        Globals.BacLinkFields[FieldNumber.PatientNumber].ImportField.LocalFieldName = "Numéro d'identification";

        Globals.BacLinkFields[FieldNumber.LocationType].ImportField.LocalFieldName = "Type patient";

        // Only the full-name field gets a column here; first and last name keep whatever settings
        // they already had.
        Globals.BacLinkFields[FieldNumber.FullName].ImportField.LocalFieldName = "Nom et prénom";
        Globals.BacLinkFields[FieldNumber.DateOfBirth].ImportField.LocalFieldName = "Date de naissance";
        Globals.BacLinkFields[FieldNumber.Age].ImportField.LocalFieldName = "Age";
        Globals.BacLinkFields[FieldNumber.Sex].ImportField.LocalFieldName = "Sexe";

        Globals.BacLinkFields[FieldNumber.DateAdmission].ImportField.LocalFieldName = "Date d'admission";

        Globals.BacLinkFields[FieldNumber.SpecimenNumber].ImportField.LocalFieldName = "Numéro de prélèvement";

        // The isolate number gets the same paired 20-character import and export length as the
        // patient number.
        Globals.BacLinkFields[FieldNumber.IsolateNumber].ImportField.LocalFieldLength = 20;
        Globals.BacLinkFields[FieldNumber.IsolateNumber].ExportField.dbLength = 20;
        Globals.BacLinkFields[FieldNumber.IsolateNumber].ImportField.LocalFieldName = "Isolate number";

        Globals.BacLinkFields[FieldNumber.SpecimenDate].ImportField.LocalFieldName = "Date de prélèvement";
        Globals.BacLinkFields[FieldNumber.SpecimenType].ImportField.LocalFieldName = "Type de prélèvement";

        Globals.BacLinkFields[FieldNumber.Organism].ImportField.LocalFieldName = "Micro-organisme";
        // As in the LDR layout, the one organism column feeds both Organism and OrganismOriginal.
        Globals.BacLinkFields[FieldNumber.OrganismOriginal].ImportField.LocalFieldName = "Micro-organisme";
        Globals.BacLinkFields[FieldNumber.TestMethod].ImportField.LocalFieldName = "Methode de détermination";

        // Make room for new additional fields
        Array.Resize(ref Globals.BacLinkFields, NrFields + ImportNrDictionaryFields + 1);

        // Replaces the drug array rather than adding to it, so only this layout's mapping remains,
        // at index 1.
        Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
        Type_ImportAntibioticFields AddDrug = new Type_ImportAntibioticFields();
        AddDrug.DrugNameField = "Nom de l'antibiotique";
        AddDrug.DrugResultField = "Method value";
        AddDrug.DrugQualResultField = "Resultat d'antibiotique";
        AddDrug.DrugTestMethod = -1;
        // Index 0 stays at its default; only index 1 carries the drug name, result value and
        // interpretation columns.
        Globals.ImportFileDrugs[1] = AddDrug;

      }

      #endregion

      #region BLIS

      /// <summary>
      /// Maps BLIS column headers onto the standard fields. It switches name handling to a single
      /// full-name column and widens the institution field. It then adds four extra fields after
      /// the standard ones: city, region, district and a received date.
      /// </summary>
      public static void BLIS()
      {
        // Taken before the resize so it points at the last existing slot; the four new fields go
        // after it.
        int NrFields = Globals.BacLinkFields.Length - 1;

        // These empty DictionaryInfo objects are passed to all four DefineBacLinkField calls. They
        // go by ref, so if a call reassigns either variable, the later calls get the reassigned
        // object.
        DictionaryInfo MyDummyDictionaryField;
        MyDummyDictionaryField = new DictionaryInfo();
        DictionaryInfo MyCodeListField;
        MyCodeListField = new DictionaryInfo();

        Type_StandardFields FieldNumber = Globals.FieldNumber;

        // Patient ID length is set to 20 for import and export together.
        Globals.BacLinkFields[FieldNumber.PatientNumber].ImportField.LocalFieldName = "Patient ID";
        Globals.BacLinkFields[FieldNumber.PatientNumber].ImportField.LocalFieldLength = 20;
        Globals.BacLinkFields[FieldNumber.PatientNumber].ExportField.dbLength = 20;

        // Institution holds a facility name here, so its import and export lengths are widened
        // together to 100.
        Globals.BacLinkFields[FieldNumber.Institution].ImportField.LocalFieldName = "Facility Name";
        Globals.BacLinkFields[FieldNumber.Institution].ImportField.LocalFieldLength = 100;
        Globals.BacLinkFields[FieldNumber.Institution].ExportField.dbLength = 100;

        // Full name is turned on for display and export, and first and last name are turned off
        // below. Only the one Name column is mapped for a person's name.
        Globals.BacLinkFields[FieldNumber.FullName].ImportField.LocalFieldName = "Name";
        Globals.BacLinkFields[FieldNumber.FullName].ImportField.IncludeInDisplay = true;
        Globals.BacLinkFields[FieldNumber.FullName].ImportField.IncludeInExport = true;

        // Switching these off keeps the unmapped first and last name fields out of the display and
        // the export.
        Globals.BacLinkFields[FieldNumber.FirstName].ImportField.IncludeInDisplay = false;
        Globals.BacLinkFields[FieldNumber.FirstName].ImportField.IncludeInExport = false;
        Globals.BacLinkFields[FieldNumber.LastName].ImportField.IncludeInDisplay = false;
        Globals.BacLinkFields[FieldNumber.LastName].ImportField.IncludeInExport = false;

        Globals.BacLinkFields[FieldNumber.DateOfBirth].ImportField.LocalFieldName = "Date of Birth";
        Globals.BacLinkFields[FieldNumber.Sex].ImportField.LocalFieldName = "Sex";

        Globals.BacLinkFields[FieldNumber.DateAdmission].ImportField.LocalFieldName = "Registration Date";

        Globals.BacLinkFields[FieldNumber.SpecimenNumber].ImportField.LocalFieldName = "Specimen ID";

        Globals.BacLinkFields[FieldNumber.SpecimenDate].ImportField.LocalFieldName = "Sample Collection Date";
        Globals.BacLinkFields[FieldNumber.SpecimenType].ImportField.LocalFieldName = "Specimen Type";
        // The standard Location field reads Sample Source. The extra field below registered as
        // Location reads the City column instead.
        Globals.BacLinkFields[FieldNumber.Location].ImportField.LocalFieldName = "Sample Source";

        Globals.BacLinkFields[FieldNumber.Organism].ImportField.LocalFieldName = "Organism";
        Globals.BacLinkFields[FieldNumber.OrganismOriginal].ImportField.LocalFieldName = "Organism";

        // Test method is mapped to the Method column, separate from the per-drug columns set at
        // the end.
        Globals.BacLinkFields[FieldNumber.TestMethod].ImportField.LocalFieldName = "Method";


        // Must equal the number of DefineBacLinkField blocks that follow, four here, because the
        // resize adds exactly this many slots. With 60 entries, NrFields is 59 and the table grows
        // to 64, adding indices 60 to 63.
        int ImportNrDictionaryFields = 4;
        // Make room for new additional fields
        Array.Resize(ref Globals.BacLinkFields, NrFields + ImportNrDictionaryFields + 1);


        {
          // NrFields is passed by ref, so any change PlusPlus makes to it carries into the next
          // block. Each block takes its index i from this call.
          int i = PlusPlus(ref NrFields);
          string iName = "Location";
          // The field's display name is Location, but it reads the City column and exports as
          // CITY.
          string iLocalFieldName = "City";
          string iExportDBName = "CITY";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          // Only this block builds a format variable. The other text blocks pass string.Empty
          // directly.
          string ifield_Format = string.Empty;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength, ifield_Format,
                             ref MyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          // Region and district below follow the same TEXT pattern with length 100 and are shown
          // and exported.
          int i = PlusPlus(ref NrFields);
          string iName = "Region";
          string iLocalFieldName = "Region";
          string iExportDBName = "REGION";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "District";
          string iLocalFieldName = "District";
          string iExportDBName = "DISTRICT";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          // A DATE field, unlike the three text fields above. Its export name comes from
          // CommonFields.Specimen.DateReceived, and it has length 8 with a date-time format
          // string.
          int i = PlusPlus(ref NrFields);
          string iName = "Sample Registration Date";
          string iLocalFieldName = "Date received";
          string iExportDBName = CommonFields.Specimen.DateReceived;
          string iFieldType = "DATE";
          int iFieldLength = 8;
          string ifield_Format = "YYYY-MM-DD HH:mm:ss";
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             ifield_Format, ref MyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }


        // ANTIBIOTIC TESTS ==========================================
        // Set fields for connecting drug names and values
        Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
        // Built after the extra fields. It is stored at index 1 of the fresh two-slot array, as in
        // the other layouts.
        Type_ImportAntibioticFields AddDrug = new Type_ImportAntibioticFields();
        AddDrug.DrugNameField = "Antibiotic";
        AddDrug.DrugResultField = "Measurement";
        AddDrug.DrugQualResultField = "Interpretation";
        AddDrug.DrugTestMethod = -1;
        Globals.ImportFileDrugs[1] = AddDrug;

      }

      #endregion

      #region SENAITE

      /// <summary>
      /// Maps SENAITE column headers onto the standard fields. Unlike the other layouts it never
      /// resizes the field table or defines extra fields. It sets the drug array to 91 slots and
      /// fills none of them here.
      /// </summary>
      public static void SENAITE()
      {
        Type_StandardFields FieldNumber = Globals.FieldNumber;

        // Institution import and export lengths are set together to 30.
        Globals.BacLinkFields[FieldNumber.Institution].ImportField.LocalFieldName = "Hospital";
        Globals.BacLinkFields[FieldNumber.Institution].ImportField.LocalFieldLength = 30;
        Globals.BacLinkFields[FieldNumber.Institution].ExportField.dbLength = 30;

        // Patient number is mapped to the medical record number column with the usual paired
        // length of 20.
        Globals.BacLinkFields[FieldNumber.PatientNumber].ImportField.LocalFieldName = "Medical record number";
        Globals.BacLinkFields[FieldNumber.PatientNumber].ImportField.LocalFieldLength = 20;
        Globals.BacLinkFields[FieldNumber.PatientNumber].ExportField.dbLength = 20;

        // First and last name are mapped to separate columns; the full-name field gets no column
        // here.
        Globals.BacLinkFields[FieldNumber.FirstName].ImportField.LocalFieldName = "Patient first name";
        Globals.BacLinkFields[FieldNumber.LastName].ImportField.LocalFieldName = "Patient last name";
        Globals.BacLinkFields[FieldNumber.DateOfBirth].ImportField.LocalFieldName = "Birthdate";
        Globals.BacLinkFields[FieldNumber.Age].ImportField.LocalFieldName = "Age";
        Globals.BacLinkFields[FieldNumber.Sex].ImportField.LocalFieldName = "Sex";
        Globals.BacLinkFields[FieldNumber.Location].ImportField.LocalFieldName = "Ward";
        // Ward is mapped to Location and admission date to its own column, as in the other
        // patient-based layouts.
        Globals.BacLinkFields[FieldNumber.DateAdmission].ImportField.LocalFieldName = "Date of admission";

        Globals.BacLinkFields[FieldNumber.SpecimenNumber].ImportField.LocalFieldName = "Accession number";
        Globals.BacLinkFields[FieldNumber.SpecimenDate].ImportField.LocalFieldName = "Collection date";
        Globals.BacLinkFields[FieldNumber.SpecimenType].ImportField.LocalFieldName = "Sample type";

        Globals.BacLinkFields[FieldNumber.Organism].ImportField.LocalFieldName = "Microorganism";
        // Both organism fields read the Microorganism column.
        Globals.BacLinkFields[FieldNumber.OrganismOriginal].ImportField.LocalFieldName = "Microorganism";

        // ANTIBIOTIC TESTS ==========================================
        Globals.ImportFileDrugs = new Type_ImportAntibioticFields[91];

      }

      #endregion

      #region SILAB - Excel file

      /// <summary>
      /// Sets up the SILAB Excel layout in four steps. It deletes the person-name, birth date,
      /// institution and department fields, then recomputes the standard indices. It then maps the
      /// remaining standard fields to column headers and appends 23 veterinary and sampling fields.
      /// One of these, animal species, is linked to a code list and a dictionary.
      /// </summary>
      public static void SILAB_Excel()
      {
        // Works on a List copy because an array cannot drop elements in place. The shortened list
        // replaces Globals.BacLinkFields afterwards.
        List<Type_ImportExportFields> iList = Globals.BacLinkFields.ToList();
        // Fields are matched by export database name, not by index, because indices shift as each
        // field is removed.
        string[] iListOfFieldsToRemove = new string[] { CommonFields.Origin.FullName, CommonFields.Origin.FirstName, CommonFields.Origin.LastName, CommonFields.Origin.MiddleName,
            CommonFields.Origin.DateOfBirth, CommonFields.Location.Institution, CommonFields.Location.Department };

        // The outer loop runs once per name; each pass rereads the list size, so removals from
        // earlier passes are taken into account.
        foreach (string tField in iListOfFieldsToRemove)
        {
          // Starts at 1, so slot 0 is never checked or removed. The break means only the first
          // field with a given name is removed; a name with no match leaves the list as it was.
          for (int i = 1, loopTo = iList.Count - 1; i <= loopTo; i++)
          {
            // Null on either side is replaced before the comparison, so a missing name does not
            // throw here.
            if ((iList[i].ExportField.dbName ?? "") == (tField ?? ""))
            {
              iList.RemoveAt(i);
              break;
            }
          }
        }

        // Positions in the new array may differ from those stored in Globals.FieldNumber. For
        // example, a field at index 20 with two removed fields before it is now at 18, so the
        // index refresh that follows must run before any use of FieldNumber.
        Globals.BacLinkFields = iList.ToArray();

        // Update backlink to newely sized variable
        ImportRoutines.FindStandardExportFields();

        // Create variables
        int NrFields = Globals.BacLinkFields.Length - 1;
        // Read only after the refresh, so these indices match the shortened table.
        Type_StandardFields FieldNumber = Globals.FieldNumber;

        // Set field names
        Globals.BacLinkFields[FieldNumber.Laboratory].ImportField.LocalFieldName = "TESTING LAB";
        // The location field here reads the farm or sender column rather than a ward or facility.
        Globals.BacLinkFields[FieldNumber.Location].ImportField.LocalFieldName = "FARM/OCC. SENDER";
        Globals.BacLinkFields[FieldNumber.LocationType].ImportField.LocalFieldName = "LOCATION TYPE";
        Globals.BacLinkFields[FieldNumber.SpecimenNumber].ImportField.LocalFieldName = "SUBMISSION NUMBER";
        Globals.BacLinkFields[FieldNumber.SpecimenDate].ImportField.LocalFieldName = "SAMPLING DATE";
        Globals.BacLinkFields[FieldNumber.SpecimenType].ImportField.LocalFieldName = "ORIGINAL MATERIAL";
        // Both specimen type fields read the ORIGINAL MATERIAL column. OrganismOriginal is not
        // given a column in this layout.
        Globals.BacLinkFields[FieldNumber.SpecimenTypeOriginal].ImportField.LocalFieldName = "ORIGINAL MATERIAL";

        Globals.BacLinkFields[FieldNumber.AgeCategory].ImportField.LocalFieldName = "AGE CATEGORY";
        Globals.BacLinkFields[FieldNumber.Sex].ImportField.LocalFieldName = "SEX";
        // Age category and age are mapped to separate columns.
        Globals.BacLinkFields[FieldNumber.Age].ImportField.LocalFieldName = "AGE";

        Globals.BacLinkFields[FieldNumber.Organism].ImportField.LocalFieldName = "ORGANISM";
        Globals.BacLinkFields[FieldNumber.TestMethod].ImportField.LocalFieldName = "METHOD";

        // Create dummies
        DictionaryInfo MyDummyCodeListField;
        // Shared empty placeholders for every block except the species block. They are passed by
        // ref, so a reassignment inside DefineBacLinkField would carry into later blocks.
        MyDummyCodeListField = new DictionaryInfo();
        DictionaryInfo MyDummyDictionaryField;
        MyDummyDictionaryField = new DictionaryInfo();

        // Must equal the 23 DefineBacLinkField blocks below; adding or removing a block means
        // changing this count too. With 50 entries after the removals, NrFields is 49 and the
        // table grows to 73.
        int ImportNrDictionaryFields = 23;

        // Make room for new additional fields
        Array.Resize(ref Globals.BacLinkFields, NrFields + ImportNrDictionaryFields + 1);

        {
          int i = PlusPlus(ref NrFields);
          // For the first three fields, the VetFields constant is both the display name and the
          // export name.
          string iName = VetFields.DataYear;
          string iLocalFieldName = "Data year";

          string iExportDBName = VetFields.DataYear;
          string iFieldType = "TEXT";
          // The data year field is text of length 4, not a DATE field.
          int iFieldLength = 4;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = VetFields.DataRepresentativeness;
          string iLocalFieldName = "Data representativeness";

          string iExportDBName = VetFields.DataRepresentativeness;
          string iFieldType = "TEXT";
          // Data representativeness is limited to 10 characters; the remaining text fields below
          // use 100.
          int iFieldLength = 10;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = VetFields.SurveillanceProgram;
          string iLocalFieldName = "Surveillance program";

          string iExportDBName = VetFields.SurveillanceProgram;
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "ACCEPTING LAB";
          string iLocalFieldName = "Accepting laboratory";

          // From here most export names are short literal codes. The exceptions come from
          // VetFields or CommonFields.
          string iExportDBName = "ACCEPTLAB";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "TESTING SECTION CODE";
          string iLocalFieldName = "Testing section code";

          string iExportDBName = "TSTSECCODE";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "TESTING SECTION";
          string iLocalFieldName = "Testing section";

          string iExportDBName = "TEST_SECT";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "SAMPLING PURPOSE";
          string iLocalFieldName = "Sampling purpose";

          string iExportDBName = "SAMP_PURP";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "PLAN";
          string iLocalFieldName = "Sampling plan";

          string iExportDBName = "SAMP_PLAN";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "SENDER";
          string iLocalFieldName = "Sample sender";

          string iExportDBName = "SAMPSENDER";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "OWNER";
          string iLocalFieldName = "Owner";

          string iExportDBName = "OWNER";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "MARKET CATEGORY";
          string iLocalFieldName = "Market category";

          // The export name comes from VetFields, while the display name is a literal.
          string iExportDBName = VetFields.MarketCategory;
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "PRG.UNIT SAMPLE";
          string iLocalFieldName = "Progressive unit sample";

          string iExportDBName = "PRG_UNIT";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }
     
        {
          int i = PlusPlus(ref NrFields);
          string iName = "DATE RECEIVED";
          string iLocalFieldName = "Date received";
          // Uses the same CommonFields export name as the BLIS received-date field, but with a
          // date-only format.
          string iExportDBName = CommonFields.Specimen.DateReceived;
          string iFieldType = "DATE";
          int iFieldLength = 8;
          string ifield_Format = "YYYYMMDD";
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength, ifield_Format,
                             ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          // District and region are also defined for BLIS with the same export names, but there
          // they are added in the other order.
          int i = PlusPlus(ref NrFields);
          string iName = "DISTRICT";
          string iLocalFieldName = "District";
          string iExportDBName = "DISTRICT";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "REGION";
          string iLocalFieldName = "Region";
          string iExportDBName = "REGION";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "DIP-TANK";
          string iLocalFieldName = "Dip tank";
          string iExportDBName = "DIP_TANK";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }


        {
          int i = PlusPlus(ref NrFields);

          // Both the code list and the dictionary get index i, the slot this field is about to
          // take, along with the species list or dictionary they draw from.
          DictionaryInfo SpeciesCodeList = CreateCodeListDictInfo(VetFields.AnimalSpecies, i, CodeListDictionaryConfiguration.FormModes.CodeList, Lists.AnimalSpecies);
          DictionaryInfo SpeciesDictionary = CreateCodeListDictInfo(VetFields.AnimalSpecies, i, CodeListDictionaryConfiguration.FormModes.CodeDictionary, Dictionaries.AnimalSpecies);

          string iName = "ORIGINAL SPECIES";
          string iLocalFieldName = "Animal species";
          string iExportDBName = VetFields.AnimalSpecies;
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          // This is the only block that passes a real code list and dictionary instead of the
          // shared placeholders.
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref SpeciesCodeList, ref SpeciesDictionary, iIncludeInDisplay, iIncludeInExport);

          // The code list and the dictionary are saved separately, each with its own form mode.
          // This happens after the field is defined, because the save gets Globals.BacLinkFields
          // with the species field already in it.
          CodeListDictionaryConfiguration.FormModes ImportDataFormMode = CodeListDictionaryConfiguration.FormModes.CodeList;
          // A one-element entries array is passed with each save.
          DictionaryInfoEntry[] savedCodeListEntries = new DictionaryInfoEntry[1];
          CodeFileLibrary.SaveUserCodesToTempFile(ImportDataFormMode, Globals.BacLinkFields, VetFields.AnimalSpecies, SpeciesCodeList, savedCodeListEntries);

          CodeListDictionaryConfiguration.FormModes ImportDictionaryFormMode = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
          DictionaryInfoEntry[] savedDictionaryEntries = new DictionaryInfoEntry[1];
          CodeFileLibrary.SaveUserCodesToTempFile(ImportDictionaryFormMode, Globals.BacLinkFields, VetFields.AnimalSpecies, SpeciesDictionary, savedDictionaryEntries);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "BREED";
          string iLocalFieldName = "Breed";
          string iExportDBName = "BREED";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "ANIMAL TYPE";
          string iLocalFieldName = "Animal type";
          // The animal type export name comes from VetFields; breed above uses a literal.
          string iExportDBName = VetFields.AnimalType;
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "SAMPLE IDENTIFICATION";
          string iLocalFieldName = "Sample identification";
          // The export name for the sample identification column is a literal code.
          string iExportDBName = "TEMPSAMPID";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "TEST";
          string iLocalFieldName = "Test name";
          string iExportDBName = "TESTNAME";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          int i = PlusPlus(ref NrFields);
          string iName = "DISEASE";
          string iLocalFieldName = "Suspected disease";
          string iExportDBName = "DIS_SUSP";
          string iFieldType = "TEXT";
          int iFieldLength = 100;
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;
          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength,
                             string.Empty, ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }

        {
          // The last of the 23 added fields: a DATE of length 8 with the same date-only format as
          // the received date.
          int i = PlusPlus(ref NrFields);
          string iName = "DATE REPORTED";
          string iLocalFieldName = "Date reported";
          string iExportDBName = "DATE_RPRTD";
          string iFieldType = "DATE";
          int iFieldLength = 8;
          string ifield_Format = "YYYYMMDD";
          bool iIncludeInDisplay = true; bool iIncludeInExport = true;

          modDatabaseRoutines.DefineBacLinkField(i, ref Globals.BacLinkFields, iName, iLocalFieldName, iExportDBName, iFieldType, iFieldLength, ifield_Format,
                             ref MyDummyCodeListField, ref MyDummyDictionaryField, iIncludeInDisplay, iIncludeInExport);
        }


        // ANTIBIOTIC TESTS ==========================================
        // Set fields for connecting drug names and values
        Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
        // The drug mapping names the ANTIBIOTIC column and two result-sentence columns for the
        // value and the interpretation. It goes at index 1 of a two-slot array, as in the other
        // layouts.
        Type_ImportAntibioticFields AddDrug = new Type_ImportAntibioticFields();
        AddDrug.DrugNameField = "ANTIBIOTIC";
        AddDrug.DrugResultField = "RESULT SENTENCE";
        AddDrug.DrugQualResultField = "SECOND RESULT SENTENCE";
        AddDrug.DrugTestMethod = -1;
        Globals.ImportFileDrugs[1] = AddDrug;

      }

      #endregion


    }

    #endregion
  }

}
