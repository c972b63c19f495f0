/*
 * Sets up the column mappings for several Vitek export layouts by changing shared global state in
 * place. Each public method in the nested configuration class writes the header text that layout
 * uses onto standard entries of Globals.BacLinkFields, and for some entries it also sets export
 * widths, date formats or display flags. Three of the methods also grow that array by four slots
 * and fill them through modDatabaseRoutines.DefineBacLinkField. Every method ends by replacing
 * Globals.ImportFileDrugs with a single antibiotic column group. Any field a method does not
 * assign keeps the value it had before the call. The file also declares the delegate types for
 * conversion notifications and a struct that holds one antibiotic result as strings.
 */
using System;
using System.Data;
using System.Data.SQLite;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// All import formats and conversion logic
    /// </summary>
    internal static partial class ImportRoutines
    {
        /// <summary>
        /// These delegate types describe the notifications raised during a conversion; all return
        /// void, so a handler can react to the event but cannot pass a value back to the code that
        /// raised it.
        /// </summary>
        public delegate void ConversionShowWaitCursorEventHandler();
        /// <summary>
        /// Sends the row count and two DataTable objects, one of sample data and one of
        /// antibiotics, in a single call, so a handler gets all three together.
        /// </summary>
        public delegate void ConversionInitialIsolateDisplayEventHandler(long rowCount, DataTable sampleDataTable, DataTable antibioticsTable);
        public delegate void ConversionMessageEventHandler(string message);
        /// <summary>
        /// Progress arrives as an int, so it is reported in whole percent steps.
        /// </summary>
        public delegate void ConversionProgressUpdateEventHandler(int percentCompleted);
        /// <summary>
        /// The count is a long, the same type as the rowCount in the initial isolate display event.
        /// </summary>
        public delegate void ConversionRowCountUpdateEventHandler(long rowCount);
        /// <summary>
        /// Passes four strings: the variable name and local code, plus the specimen number and
        /// patient ID that go with them.
        /// </summary>
        public delegate void NewCodeEventHandler(string variableName, string localCode, string specNum, string patientID);
        public delegate void ShowConversionProgressFormEventEventHandler();

        private partial class FileFormatDefaultConfigurations
        {
            /// <summary>
            /// Loads the Observa layout: it maps the standard fields to this layout's English
            /// headers, appends four text fields (Nursing Service, Specimen Site, Bionumber,
            /// Probability), and declares one antibiotic group made of name, MIC and category
            /// columns.
            /// </summary>
            public static void VitekObserva()
            {
                // The members of FieldNumber give each standard field's position in BacLinkFields,
                // and each is cast to int so it can be used as an array index.
                Type_StandardFields fields = Globals.FieldNumber;
                // LocalFieldName holds the exact header text this layout uses for the field;
                // setting it changes only the import side and leaves the export settings alone.
                Globals.BacLinkFields[(int)fields.LastName].ImportField.LocalFieldName = "Last Name";
                Globals.BacLinkFields[(int)fields.FirstName].ImportField.LocalFieldName = "First Name";
                // The layout maps a full-name column as well as separate last and first name
                // columns.
                Globals.BacLinkFields[(int)fields.FullName].ImportField.LocalFieldName = "Patient Name";
                Globals.BacLinkFields[(int)fields.Sex].ImportField.LocalFieldName = "Gender";
                Globals.BacLinkFields[(int)fields.DateOfBirth].ImportField.LocalFieldName = "Birth Date";
                Globals.BacLinkFields[(int)fields.Age].ImportField.LocalFieldName = "Age at Admission";
                Globals.BacLinkFields[(int)fields.PatientNumber].ImportField.LocalFieldName = "Patient ID";
                Globals.BacLinkFields[(int)fields.SpecimenNumber].ImportField.LocalFieldName = "Accession Number";
                Globals.BacLinkFields[(int)fields.IsolateNumber].ImportField.LocalFieldName = "Isolate Number";
                // Widens the exported isolate number to 15 characters for this layout, and the
                // Location line below sets 30.
                Globals.BacLinkFields[(int)fields.IsolateNumber].ExportField.dbLength = 15;
                Globals.BacLinkFields[(int)fields.Institution].ImportField.LocalFieldName = "Health Care Facility";
                Globals.BacLinkFields[(int)fields.Location].ImportField.LocalFieldName = "Location";
                Globals.BacLinkFields[(int)fields.Location].ExportField.dbLength = 30;
                Globals.BacLinkFields[(int)fields.Department].ImportField.LocalFieldName = "Clinical Service";
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.LocalFieldName = "Date Collected";
                Globals.BacLinkFields[(int)fields.SpecimenType].ImportField.LocalFieldName = "Source";
                Globals.BacLinkFields[(int)fields.Organism].ImportField.LocalFieldName = "Organism Name";
                // Assigning an empty name removes any header a previous configuration left on
                // Serotype, BetaLactamase, Comment and Origin, because none of these is named for
                // this layout.
                Globals.BacLinkFields[(int)fields.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.Comment].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.DateAdmission].ImportField.LocalFieldName = "Admission Date";
                Globals.BacLinkFields[(int)fields.Origin].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.LocalFieldName = "Test Type";
                // Marks the test method for display as well as mapping it to the "Test Type"
                // column.
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.IncludeInDisplay = true;

                // GetUpperBound(0) gives the last valid index, not the length; for example, with
                // 40 entries i is 39 and the resize gives 39 + 4 + 1 = 44 slots, so the positions
                // from 40 to 43 are free for the four new fields.
                int i = Globals.BacLinkFields.GetUpperBound(0);
                // Array.Resize copies the existing entries into a longer array and puts it back
                // into Globals.BacLinkFields, so the standard entries keep their positions and the
                // new slots start at their default values.
                Array.Resize(ref Globals.BacLinkFields, i + 4 + 1);

                // These two DictionaryInfo objects are passed by ref to all four
                // DefineBacLinkField calls below, so the same pair is shared across the calls
                // rather than a new pair being made for each one.
                DictionaryInfo tempDictInfo = new DictionaryInfo();
                DictionaryInfo tempDisplayInfo = new DictionaryInfo();

                // The field number comes from PlusPlus with i passed by ref, so any change it
                // makes to the counter carries over to the next call; the four calls together must
                // stay within the four slots added by the resize.
                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Nursing Service",
                    fieldName: "Nursing Service",
                    dbName: "NURS_SERV",
                    dbType: "TEXT",
                    dBLength: 20,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                // The second added field follows the same pattern with its own database column
                // name and a width of 20.
                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Specimen Site",
                    fieldName: "Specimen Site",
                    dbName: "SPEC_SITE",
                    dbType: "TEXT",
                    dBLength: 20,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Bionumber",
                    fieldName: "Bionumber",
                    dbName: "BIONUMBER",
                    dbType: "TEXT",
                    dBLength: 20,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                // The probability field is stored as TEXT only three characters wide, under the
                // database name written here.
                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Probability",
                    fieldName: "Probability",
                    dbName: "PROBABILTY",
                    dbType: "TEXT",
                    dBLength: 3,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                // Creates a new two-slot array, which drops any antibiotic groups from a previous
                // configuration. Only index 1 is filled, so index 0 keeps its default value.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                Type_ImportAntibioticFields drugGroup = new Type_ImportAntibioticFields(); // There is only one antibiotic group in this file type
                // These are the headers of the columns that hold, for each row, the drug name, its
                // numeric result and its category result.
                drugGroup.DrugNameField = "Antibiotic Name";
                drugGroup.DrugResultField = "Final MIC";
                drugGroup.DrugQualResultField = "Final Category";
                drugGroup.DrugTestMethod = 1;
                Globals.ImportFileDrugs[1] = drugGroup;
            }

            /// <summary>
            /// Loads the MAESTRIA layout in the same way as Observa, but it uses patient-prefixed
            /// English headers, gives the three standard date fields a month-first format, and
            /// appends Specimen Source, Testing Date, Bio Number and Percent Probability.
            /// </summary>
            public static void Vitek_MAESTRIA()
            {
                Type_StandardFields fields = Globals.FieldNumber;
                Globals.BacLinkFields[(int)fields.LastName].ImportField.LocalFieldName = "Patient Last Name";
                Globals.BacLinkFields[(int)fields.FirstName].ImportField.LocalFieldName = "Patient First Name";
                Globals.BacLinkFields[(int)fields.PatientNumber].ImportField.LocalFieldName = "Patient ID";
                // Widens the exported patient ID to 20 characters.
                Globals.BacLinkFields[(int)fields.PatientNumber].ExportField.dbLength = 20;
                Globals.BacLinkFields[(int)fields.SpecimenNumber].ImportField.LocalFieldName = "Lab ID";
                Globals.BacLinkFields[(int)fields.Sex].ImportField.LocalFieldName = "Sex";
                Globals.BacLinkFields[(int)fields.DateOfBirth].ImportField.LocalFieldName = "Patient Birthday";
                // "M/D/Y" makes the birth date read month first, then day, then year; the
                // admission and collection dates below use the same order.
                Globals.BacLinkFields[(int)fields.DateOfBirth].ImportField.DateField.DateFormat = "M/D/Y";
                Globals.BacLinkFields[(int)fields.Age].ImportField.LocalFieldName = "Age";
                Globals.BacLinkFields[(int)fields.Location].ImportField.LocalFieldName = "Patient Location";
                Globals.BacLinkFields[(int)fields.DateAdmission].ImportField.LocalFieldName = "Patient Admission Date";
                Globals.BacLinkFields[(int)fields.DateAdmission].ImportField.DateField.DateFormat = "M/D/Y";
                Globals.BacLinkFields[(int)fields.Department].ImportField.LocalFieldName = "Department";
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.LocalFieldName = "Collection Date";
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.DateField.DateFormat = "M/D/Y";
                // The specimen type is mapped to the grouped specimen column, and the finer source
                // column becomes the Specimen Source field that is added below.
                Globals.BacLinkFields[(int)fields.SpecimenType].ImportField.LocalFieldName = "Specimen Type Group";
                Globals.BacLinkFields[(int)fields.Organism].ImportField.LocalFieldName = "Organism Name";
                Globals.BacLinkFields[(int)fields.IsolateNumber].ImportField.LocalFieldName = "Isolate Number";
                // Unlike Observa, this method does not touch FullName or Institution, so both keep
                // whatever mapping they had before the call.
                Globals.BacLinkFields[(int)fields.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.Comment].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.Origin].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.LocalFieldName = "Method";
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.IncludeInDisplay = true;

                // This resize works as it does in Observa: the array ends up four slots longer
                // than it was on entry to this method.
                int i = Globals.BacLinkFields.GetUpperBound(0);
                Array.Resize(ref Globals.BacLinkFields, i + 4 + 1);

                DictionaryInfo tempDictInfo = new DictionaryInfo();
                DictionaryInfo tempDisplayInfo = new DictionaryInfo();

                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Specimen Source",
                    fieldName: "Specimen Source",
                    dbName: "SPEC_SRCE",
                    dbType: "TEXT",
                    dBLength: 20,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                // Testing Date is the only added field with a DATE type; it has a width of 8 and
                // uses the same month-first format as the standard dates.
                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Testing Date",
                    fieldName: "Testing Date",
                    dbName: "TEST_DATE",
                    dbType: "DATE",
                    dBLength: 8,
                    dbFormat: "M/D/Y",
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Bio Number",
                    fieldName: "Bio Number",
                    dbName: "BIONUMBER",
                    dbType: "TEXT",
                    dBLength: 20,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                // Percent Probability uses the same database name and 3-character width as the
                // Observa probability field.
                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Percent Probability",
                    fieldName: "Percent Probability",
                    dbName: "PROBABILTY",
                    dbType: "TEXT",
                    dBLength: 3,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                // As in the other methods, the new array replaces the old antibiotic group list,
                // and only slot 1 holds the single group.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                Type_ImportAntibioticFields drugGroup = new Type_ImportAntibioticFields(); // There is only one antibiotic group in this file type
                drugGroup.DrugNameField = "Drug  Name";
                drugGroup.DrugResultField = "MIC";
                drugGroup.DrugQualResultField = "Result";
                drugGroup.DrugTestMethod = 1;
                Globals.ImportFileDrugs[1] = drugGroup;
            }

            /// <summary>
            /// Loads the MYLA layout. It matches MAESTRIA except for the specimen type header, a
            /// mapped comment column, a 5-character probability field and the drug name header.
            /// </summary>
            public static void Vitek_MYLA()
            {
                Type_StandardFields fields = Globals.FieldNumber;
                Globals.BacLinkFields[(int)fields.LastName].ImportField.LocalFieldName = "Patient Last Name";
                Globals.BacLinkFields[(int)fields.FirstName].ImportField.LocalFieldName = "Patient First Name";
                Globals.BacLinkFields[(int)fields.PatientNumber].ImportField.LocalFieldName = "Patient ID";
                Globals.BacLinkFields[(int)fields.PatientNumber].ExportField.dbLength = 20;
                Globals.BacLinkFields[(int)fields.SpecimenNumber].ImportField.LocalFieldName = "Lab ID";
                Globals.BacLinkFields[(int)fields.Sex].ImportField.LocalFieldName = "Sex";
                Globals.BacLinkFields[(int)fields.DateOfBirth].ImportField.LocalFieldName = "Patient Birthday";
                Globals.BacLinkFields[(int)fields.DateOfBirth].ImportField.DateField.DateFormat = "M/D/Y";
                Globals.BacLinkFields[(int)fields.Age].ImportField.LocalFieldName = "Age";
                Globals.BacLinkFields[(int)fields.Location].ImportField.LocalFieldName = "Patient Location";
                Globals.BacLinkFields[(int)fields.DateAdmission].ImportField.LocalFieldName = "Patient Admission Date";
                Globals.BacLinkFields[(int)fields.DateAdmission].ImportField.DateField.DateFormat = "M/D/Y";
                Globals.BacLinkFields[(int)fields.Department].ImportField.LocalFieldName = "Department";
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.LocalFieldName = "Collection Date";
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.DateField.DateFormat = "M/D/Y";
                // This layout maps the plain specimen type column, whereas MAESTRIA maps its
                // grouped column.
                Globals.BacLinkFields[(int)fields.SpecimenType].ImportField.LocalFieldName = "Specimen Type";
                Globals.BacLinkFields[(int)fields.Organism].ImportField.LocalFieldName = "Organism Name";
                Globals.BacLinkFields[(int)fields.IsolateNumber].ImportField.LocalFieldName = "Isolate Number";
                Globals.BacLinkFields[(int)fields.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                // This is the only English layout here that reads comments, and it takes them from
                // the coded comments column.
                Globals.BacLinkFields[(int)fields.Comment].ImportField.LocalFieldName = "Coded comments";
                Globals.BacLinkFields[(int)fields.Origin].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.LocalFieldName = "Method";
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.IncludeInDisplay = true;

                int i = Globals.BacLinkFields.GetUpperBound(0);
                Array.Resize(ref Globals.BacLinkFields, i + 4 + 1);

                DictionaryInfo tempDictInfo = new DictionaryInfo();
                DictionaryInfo tempDisplayInfo = new DictionaryInfo();

                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Specimen Source",
                    fieldName: "Specimen Source",
                    dbName: "SPEC_SRCE",
                    dbType: "TEXT",
                    dBLength: 20,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Testing Date",
                    fieldName: "Testing Date",
                    dbName: "TEST_DATE",
                    dbType: "DATE",
                    dBLength: 8,
                    dbFormat: "M/D/Y",
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Bio Number",
                    fieldName: "Bio Number",
                    dbName: "BIONUMBER",
                    dbType: "TEXT",
                    dBLength: 20,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                // The probability field is 5 characters wide here, against 3 in the other two
                // layouts that add it.
                modDatabaseRoutines.DefineBacLinkField(
                    fieldNum: PlusPlus(ref i),
                    ref Globals.BacLinkFields,
                    localName: "Percent Probability",
                    fieldName: "Percent Probability",
                    dbName: "PROBABILTY",
                    dbType: "TEXT",
                    dBLength: 5,
                    dbFormat: string.Empty,
                    importDictionary: ref tempDictInfo,
                    importDisplay: ref tempDisplayInfo,
                    includeInExport: true,
                    includeInDisplay: true);

                // The antibiotic group has the same shape as in MAESTRIA; only the drug name
                // header text differs.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                Type_ImportAntibioticFields drugGroup = new Type_ImportAntibioticFields(); // There is only one antibiotic group in this file type
                drugGroup.DrugNameField = "Drug Name";
                drugGroup.DrugResultField = "MIC";
                drugGroup.DrugQualResultField = "Result";
                drugGroup.DrugTestMethod = 1;
                Globals.ImportFileDrugs[1] = drugGroup;
            }

            /// <summary>
            /// Loads the REAL layout with Spanish headers. It adds no extra fields and does not
            /// resize the array, so BacLinkFields keeps its length, and it reads dates day first.
            /// </summary>
            public static void Vitek_REAL()
            {
                Type_StandardFields fields = Globals.FieldNumber;
                Globals.BacLinkFields[(int)fields.LastName].ImportField.LocalFieldName = "Primer Apellido del Paciente";
                Globals.BacLinkFields[(int)fields.FirstName].ImportField.LocalFieldName = "Primer Nombre del Paciente";
                Globals.BacLinkFields[(int)fields.FullName].ImportField.LocalFieldName = "Apellidos y Nombres del Paciente";
                // Widens the full name export to 80 characters, which leaves room for a combined
                // surname-and-name value.
                Globals.BacLinkFields[(int)fields.FullName].ExportField.dbLength = 80;
                Globals.BacLinkFields[(int)fields.PatientNumber].ImportField.LocalFieldName = "Identificador de Paciente";
                Globals.BacLinkFields[(int)fields.PatientNumber].ExportField.dbLength = 20;
                Globals.BacLinkFields[(int)fields.SpecimenNumber].ImportField.LocalFieldName = "Código de barras";
                Globals.BacLinkFields[(int)fields.Sex].ImportField.LocalFieldName = "Género (Cód)";
                Globals.BacLinkFields[(int)fields.DateOfBirth].ImportField.LocalFieldName = "Fecha de Nacimiento del Paciente";
                // "D/M/Y" reads the day before the month, so a value such as 03/07 is taken as the
                // 3rd of the 7th month; the specimen date below uses the same order.
                Globals.BacLinkFields[(int)fields.DateOfBirth].ImportField.DateField.DateFormat = "D/M/Y";
                Globals.BacLinkFields[(int)fields.Age].ImportField.LocalFieldName = "Edad";
                Globals.BacLinkFields[(int)fields.Location].ImportField.LocalFieldName = "Localización de Paciente";
                // Location and Institution are both widened to 50 characters for export.
                Globals.BacLinkFields[(int)fields.Location].ExportField.dbLength = 50;
                Globals.BacLinkFields[(int)fields.Institution].ImportField.LocalFieldName = "Origen";
                Globals.BacLinkFields[(int)fields.Institution].ExportField.dbLength = 50;
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.LocalFieldName = "Fecha de Extracción de la Muestra";
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.DateField.DateFormat = "D/M/Y";
                Globals.BacLinkFields[(int)fields.SpecimenType].ImportField.LocalFieldName = "Tipo de Muestra";
                Globals.BacLinkFields[(int)fields.Organism].ImportField.LocalFieldName = "Microorganismo";
                Globals.BacLinkFields[(int)fields.IsolateNumber].ImportField.LocalFieldName = "Secuencia de aislamiento";
                Globals.BacLinkFields[(int)fields.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.Comment].ImportField.LocalFieldName = "Comentario del aislamiento";
                Globals.BacLinkFields[(int)fields.Origin].ImportField.LocalFieldName = string.Empty;
                // Only this layout assigns a header to SpecimenReason; KERN clears it, and the
                // English layouts leave it untouched.
                Globals.BacLinkFields[(int)fields.SpecimenReason].ImportField.LocalFieldName = "Motivo";
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.LocalFieldName = "Método antibiograma";
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.IncludeInDisplay = true;

                // Slot 1 holds the one antibiotic group, whose columns here are the coded drug,
                // the result value and the coded interpretation.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                Type_ImportAntibioticFields drugGroup = new Type_ImportAntibioticFields(); // There is only one antibiotic group in this file type
                drugGroup.DrugNameField = "Antibiótico (Cód)";
                drugGroup.DrugResultField = "Valor  Resultado antibiograma";
                drugGroup.DrugQualResultField = "Resultado antibiograma (Cód)";
                drugGroup.DrugTestMethod = 1;
                Globals.ImportFileDrugs[1] = drugGroup;
            }

            /// <summary>
            /// Loads the KERN layout, which uses upper-case Spanish column identifiers and
            /// day-first dates. Like REAL it adds no fields, but it widens several exports and
            /// marks Institution for display.
            /// </summary>
            public static void Vitek_KERN()
            {
                Type_StandardFields fields = Globals.FieldNumber;
                Globals.BacLinkFields[(int)fields.LastName].ImportField.LocalFieldName = "PACIENTE_APELLIDO";
                Globals.BacLinkFields[(int)fields.FirstName].ImportField.LocalFieldName = "PACIENTE_NOMBRE";
                Globals.BacLinkFields[(int)fields.FullName].ImportField.LocalFieldName = "COMPLETO";
                Globals.BacLinkFields[(int)fields.FullName].ExportField.dbLength = 80;
                Globals.BacLinkFields[(int)fields.PatientNumber].ImportField.LocalFieldName = "PACIENTE_IDENTIFICACION";
                // The patient ID and specimen number exports are both widened to 30 characters.
                Globals.BacLinkFields[(int)fields.PatientNumber].ExportField.dbLength = 30;
                Globals.BacLinkFields[(int)fields.SpecimenNumber].ImportField.LocalFieldName = "MUESTRA_IDENTIFICACION";
                Globals.BacLinkFields[(int)fields.SpecimenNumber].ExportField.dbLength = 30;
                Globals.BacLinkFields[(int)fields.Sex].ImportField.LocalFieldName = "PACIENTE_SEXO";
                Globals.BacLinkFields[ (int)fields.DateOfBirth].ImportField.LocalFieldName = "PACIENTE_FECHA_NAC";
                Globals.BacLinkFields[ (int)fields.DateOfBirth].ImportField.DateField.DateFormat = "D/M/Y";
                Globals.BacLinkFields[(int)fields.Age].ImportField.LocalFieldName = "PACIENTE_EDAD";
                Globals.BacLinkFields[(int)fields.Location].ImportField.LocalFieldName = "SECTOR_CODEXT";
                Globals.BacLinkFields[(int)fields.Location].ExportField.dbLength = 50;
                // IncludeInDisplay is set on Institution before its name is assigned; the two
                // settings are independent, so their order does not matter.
                Globals.BacLinkFields[(int)fields.Institution].ImportField.IncludeInDisplay = true;
                Globals.BacLinkFields[(int)fields.Institution].ImportField.LocalFieldName = "ORIGEN";
                Globals.BacLinkFields[(int)fields.Institution].ExportField.dbLength = 50;
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.LocalFieldName = "MUESTRA_FECHA_TOMA";
                Globals.BacLinkFields[(int)fields.SpecimenDate].ImportField.DateField.DateFormat = "D/M/Y";
                Globals.BacLinkFields[(int)fields.SpecimenType].ImportField.LocalFieldName = "MUESTRA_TIPO_DESCRIPCION";
                Globals.BacLinkFields[(int)fields.Organism].ImportField.LocalFieldName = "ORGANISMO";
                Globals.BacLinkFields[(int)fields.IsolateNumber].ImportField.LocalFieldName = "SECUENCIA_ID";
                Globals.BacLinkFields[(int)fields.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.Comment].ImportField.LocalFieldName = "COMENTARIO";
                // Allows comments of up to 255 characters on export.
                Globals.BacLinkFields[(int)fields.Comment].ExportField.dbLength = 255;
                Globals.BacLinkFields[(int)fields.Origin].ImportField.LocalFieldName = string.Empty;
                // Clears SpecimenReason so that no header from an earlier configuration stays on
                // this field.
                Globals.BacLinkFields[(int)fields.SpecimenReason].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.LocalFieldName = "TIPO_ATB";
                Globals.BacLinkFields[(int)fields.TestMethod].ImportField.IncludeInDisplay = true;

                // The result column for this group is taken from the header named here, and the
                // category comes from the sensitivity column.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                Type_ImportAntibioticFields drugGroup = new Type_ImportAntibioticFields(); // There is only one antibiotic group in this file type
                drugGroup.DrugNameField = "CALNEVIO_CODIGO";
                drugGroup.DrugResultField = "ATB_HALO";
                drugGroup.DrugQualResultField = "ATB_SENSIBILIDAD";
                drugGroup.DrugTestMethod = 1;
                Globals.ImportFileDrugs[1] = drugGroup;
            }
        }

        /// <summary>
        /// Holds one antibiotic result with every part kept as a string: the drug code, name and
        /// potency, the numeric and qualitative results, the MIC modifier, the test method and the
        /// guideline.
        /// </summary>
        private struct Type_AntibioticResults
        {
            public string ResultDrugCode;
            public string ResultDrugName;
            public string ResultDrugPotency;
            public string ResultTestResult;
            public string ResultTestQualResult;
            /// <summary>
            /// The MIC modifier is stored apart from ResultTestResult, so the numeric value and any
            /// qualifier attached to it can be read independently.
            /// </summary>
            public string ResultMicModifier;
            public string ResultTestMethod;
            public string ResultTestGuideline;
        }
    }
}
