' These routines adapt the shared field table g_BacLinkFields to two import formats, BLIS and
' SENAITE, by setting the column name each standard field is read from and, for some fields, its
' import and export length. The BLIS routine also grows the table by four entries after its
' current last index, defines them through DefineBacLinkField, and maps a single drug entry in
' g_ImportFileDrugs. The SENAITE routine only renames and resizes existing fields and sizes the
' drug array. Both index the table through g_FieldNumber, so that table and g_FieldNumber must
' already be set up before either runs.
Imports TorroTec
Imports TorroTec.CommonFields

Namespace BacLink
Partial Friend Module modImportRoutines

    Private Sub GetBLIS_Fields()

        'Define fields specific to BLIS file format
        Dim iBacLinkFldCnt As Integer = g_BacLinkFields.Count - 1
        ' Number of fields appended below; it must match the four DefineBacLinkField calls, or the
        ' ReDim leaves empty slots or a call indexes past the end. For example, with Count = 50
        ' the upper bound is 49, the array becomes 0..53 and the new fields sit at 50 through 53.
        Dim iAdditionalTabs As Integer = 4
        Dim iNextPos As Integer
        ' These two records are passed to each of the four DefineBacLinkField calls as they are
        ' created here, with nothing set on them.
        Dim drugDictRecord As New DictionaryInfo
        Dim testDictRecord As New DictionaryInfo

        With g_FieldNumber
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "Patient ID"
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldLength = 20
            g_BacLinkFields(.PatientNumber).ExportField.dbLength = 20

            g_BacLinkFields(.Institution).ImportField.LocalFieldName = "Facility Name"
            g_BacLinkFields(.Institution).ImportField.LocalFieldLength = 100
            g_BacLinkFields(.Institution).ExportField.dbLength = 100

            ' BLIS gives one combined name column, so FullName is shown and exported while
            ' FirstName and LastName are hidden from both.
            g_BacLinkFields(.FullName).ImportField.LocalFieldName = "Name"
            g_BacLinkFields(.FullName).ImportField.IncludeInDisplay = True
            g_BacLinkFields(.FullName).ImportField.IncludeInExport = True
            g_BacLinkFields(.FirstName).ImportField.IncludeInDisplay = False
            g_BacLinkFields(.FirstName).ImportField.IncludeInExport = False

            g_BacLinkFields(.LastName).ImportField.IncludeInDisplay = False
            g_BacLinkFields(.LastName).ImportField.IncludeInExport = False

            g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "Date of Birth"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Sex"

            g_BacLinkFields(.DateAdmission).ImportField.LocalFieldName = "Registration Date"

            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "Specimen ID"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Sample Collection Date"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Specimen Type"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "Sample Source"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Organism"
            ' Both organism fields read the same "Organism" column.
            g_BacLinkFields(.OrganismOriginal).ImportField.LocalFieldName = "Organism"

            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = "Method"

            'Add additional database fields
            ReDim Preserve g_BacLinkFields(iBacLinkFldCnt + iAdditionalTabs)

            'BLIS has the City at the organization level
            'CALNEVIO does not
            iNextPos = iBacLinkFldCnt + 1
            ' iBacLinkFldCnt was taken before the ReDim, so these offsets land on the newly added
            ' slots and leave the existing fields in place.
            DefineBacLinkField(iNextPos, g_BacLinkFields, "Location", "City", "CITY", "TEXT", 100, String.Empty, drugDictRecord, testDictRecord, True, True)

            'BLIS has Region in the export creation form
            iNextPos = iBacLinkFldCnt + 2
            DefineBacLinkField(iNextPos, g_BacLinkFields, "Region", "Region", "REGION", "TEXT", 100, String.Empty, drugDictRecord, testDictRecord, True, True)

            'BLIS has District in the export creation form
            iNextPos = iBacLinkFldCnt + 3
            DefineBacLinkField(iNextPos, g_BacLinkFields, "District", "District", "DISTRICT", "TEXT", 100, String.Empty, drugDictRecord, testDictRecord, True, True)

            iNextPos = iBacLinkFldCnt + 4
            ' Unlike the three text fields above, this one takes its name from
            ' Specimen.DateReceived and uses a date type with an explicit format pattern.
            DefineBacLinkField(iNextPos, g_BacLinkFields, "Sample Registration Date", "Date received", Specimen.DateReceived, "DATE", 8, "YYYY-MM-DD HH:mm:ss", drugDictRecord, testDictRecord, True, True)

        End With

        'Define default drugs and
        'Define all drugs available in the data source
        ReDim g_ImportFileDrugs(1)
        ' Only slot 1 is filled, with the column names for the drug name, the measured result and
        ' the interpretation. The ReDim leaves slot 0 unset here.
        With g_ImportFileDrugs(1)
            .DrugNameField = "Antibiotic"
            .DrugResultField = "Measurement"
            .DrugQualResultField = "Interpretation"
            .DrugTestMethod = -1
        End With

    End Sub

    ''' <summary>
    ''' Maps SENAITE column names onto the standard fields. It adds no extra fields, and it keeps
    ''' the separate first and last name columns where BLIS uses one full name.
    ''' </summary>
    Private Sub GetSENAITE_Fields()

        With g_FieldNumber
            g_BacLinkFields(.Institution).ImportField.LocalFieldName = "Hospital"
            g_BacLinkFields(.Institution).ImportField.LocalFieldLength = 30
            g_BacLinkFields(.Institution).ExportField.dbLength = 30

            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "Medical record number"
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldLength = 20
            g_BacLinkFields(.PatientNumber).ExportField.dbLength = 20

            g_BacLinkFields(.FirstName).ImportField.LocalFieldName = "Patient first name"
            g_BacLinkFields(.LastName).ImportField.LocalFieldName = "Patient last name"
            g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "Birthdate"
            g_BacLinkFields(.Age).ImportField.LocalFieldName = "Age"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Sex"

            g_BacLinkFields(.Location).ImportField.LocalFieldName = "Ward"

            g_BacLinkFields(.DateAdmission).ImportField.LocalFieldName = "Date of admission"

            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "Accession number"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Collection date"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Sample type"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Microorganism"
            g_BacLinkFields(.OrganismOriginal).ImportField.LocalFieldName = "Microorganism"

            ' Allocates slots 0 through 90 for import drugs but puts no column names into them
            ' here, unlike the BLIS routine.
            ReDim g_ImportFileDrugs(90)

        End With

    End Sub

End Module
End Namespace
