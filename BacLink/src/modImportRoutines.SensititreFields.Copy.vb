' Maps the columns of a Sensititre export, named "FIELD n", onto BacLink fields and supplies
' byte-code sequences for some field labels. GetSensititreExportFields fills in column names in
' the shared g_BacLinkFields array, adds one test-date field at its end, and rebuilds the shared
' g_ImportFileDrugs table for 60 drugs. GetJapaneseStringsMic2000 picks a byte array by common
' field name and passes it to MakeDoubleByteString with the "PRINTBYTES" option.
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines
    'List of Sensititre import fields and formats
    Private Sub GetSensititreExportFields()
        ' nField is the current last index (Count - 1), and nStep is the number of fields appended
        ' below.
        Dim nField As Integer = g_BacLinkFields.Count - 1
        Dim nStep As Integer = 1

        Dim ImportDictionary As New DictionaryInfo
        Dim ExportDictionary As New DictionaryInfo

        With g_FieldNumber
            ' Only the patient number gets an explicit length of 20, on both the import and export
            ' side; other entries keep whatever length they already had.
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "FIELD 3"
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldLength = 20
            g_BacLinkFields(.PatientNumber).ExportField.dbLength = 20
            g_BacLinkFields(.FirstName).ImportField.LocalFieldName = "FIELD 5"
            g_BacLinkFields(.LastName).ImportField.LocalFieldName = "FIELD 4"
            g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "FIELD 13"
            g_BacLinkFields(.Age).ImportField.LocalFieldName = "FIELD 14"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "FIELD 15"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "FIELD 7"
            g_BacLinkFields(.IsolateNumber).ImportField.LocalFieldName = "FIELD 8"
            ' Column 40 supplies both the specimen date and the antimicrobial test date defined
            ' below.
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "FIELD 40"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "FIELD 11"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "FIELD 10"
            ' Organism and OrganismOriginal read the same column, so both start from the same raw
            ' value.
            g_BacLinkFields(.OrganismOriginal).ImportField.LocalFieldName = "FIELD 10"
        End With

        ' The array must grow before DefineBacLinkField writes to index nField + 1, and Preserve
        ' keeps the entries set above; with a Count of 50, nField is 49 and the bounds become 0 to
        ' 50.
        ReDim Preserve g_BacLinkFields(nField + nStep + 0)

        DefineBacLinkField(nField + 1,
                           g_BacLinkFields,
                           "FIELD 40",
                           "Antimicrobials - Test date",
                           "DATE_AST",
                           "DATE",
                           8,
                           "YYYY-MM-DD",
                           ImportDictionary,
                           ExportDictionary,
                           True,
                           True)

        'Define antibiotic import
        ReDim g_ImportFileDrugs(0 To 60)

        ' Index 0 of g_ImportFileDrugs is left unfilled, and drugs are stored at indexes 1 to 60.
        For nDrug As Integer = 1 To 60
            ' Each drug takes three consecutive columns: name, result, then qualitative result.
            ' Drug 1 uses columns 41 to 43, and drug 60 uses columns 218 to 220.
            Dim FirstField As Integer = 41 + (nDrug - 1) * 3

            With g_ImportFileDrugs(nDrug)
                .DrugNameField = $"FIELD {FirstField.ToInvariant()}"
                .DrugResultField = $"FIELD {(FirstField + 1).ToInvariant()}"
                .DrugQualResultField = $"FIELD {(FirstField + 2).ToInvariant()}"
            End With
        Next

    End Sub

    ''' <summary>
    ''' l_FieldName is only read, never changed, even though it is passed ByRef.
    ''' </summary>
    Private Function GetJapaneseStringsMic2000(ByRef l_FieldName As String) As String

        ' A field name matching no Case leaves this array empty when it is passed on.
        Dim nChar = New Integer() {}
        Dim vChar As Object = Nothing

        Select Case l_FieldName
            Case CommonFields.Specimen.SpecimenDate
                ' In every Case, element 0 is left unset and the codes start at index 1, so each
                ' upper bound equals the number of codes.
                ReDim nChar(0 To 6)
                nChar(1) = 141
                nChar(2) = 204
                nChar(3) = 142
                nChar(4) = 230
                nChar(5) = 147
                nChar(6) = 250
            Case CommonFields.Origin.FullName
                ReDim nChar(0 To 4)
                nChar(1) = 142
                nChar(2) = 129
                nChar(3) = 150
                nChar(4) = 188
            Case CommonFields.Specimen.SpecimenNumber
                ReDim nChar(0 To 8)
                nChar(1) = 140
                nChar(2) = 159
                nChar(3) = 145
                nChar(4) = 204
                nChar(5) = 148
                nChar(6) = 212
                nChar(7) = 141
                nChar(8) = 134
            Case CommonFields.Specimen.SpecimenType
                ReDim nChar(0 To 8)
                nChar(1) = 140
                nChar(2) = 159
                nChar(3) = 141
                nChar(4) = 184
                nChar(5) = 141
                nChar(6) = 222
                nChar(7) = 151
                nChar(8) = 191
            Case CommonFields.Microbiology.Organism
                ReDim nChar(0 To 4)
                nChar(1) = 139
                nChar(2) = 219
                nChar(3) = 150
                nChar(4) = 188
            Case CommonFields.Location.Ward
                ReDim nChar(0 To 4)
                nChar(1) = 144
                nChar(2) = 102
                nChar(3) = 151
                nChar(4) = 195
        End Select

        ' vChar is passed as Nothing, and the empty string is the second argument.
        Return MakeDoubleByteString("PRINTBYTES",
                                    "",
                                    nChar,
                                    vChar)


    End Function

End Module

End Namespace
