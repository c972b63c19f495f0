Imports System.IO
Imports TorroTec
Imports TorroTec.dBASE_Library

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Returns False when no file name is set, when creating a missing file fails, or when required
    ''' fields are missing. Codes are stored from index 1, and index 0 is always an empty entry.
    ''' </summary>
    Public Function ImportCodesFromFile(ByRef TheCodeListOrDictionary As CodeListDictionaryConfiguration.FormModes,
                                        ByRef TheDictionary As DictionaryInfo, ByRef TheDictionaryHeaders() As String,
                                        ByRef TheDictionaryCodes() As DictionaryInfoEntry, ByRef NUMCODESMAX As Integer,
                                        ByRef IfValidDictionaryCheck As Boolean, ByRef IfUpdateDictionary As Boolean) As Boolean

        Dim l_BadDictionary As Boolean
        Dim l_FieldLength As Integer
        Dim l_CalnevioCode As String = String.Empty
        Dim t As Integer
        Dim l_LocalCode As String = String.Empty
        Dim l_Buffer As String = String.Empty

        ' Start with only the placeholder at index 0, so an early return leaves no codes from an
        ' earlier import.
        TheDictionaryCodes = New DictionaryInfoEntry(0) {}

        'Return if no file has been selected
        If TheDictionary.DictFileName = "" Then Return False

        Dim SameFile As Boolean = False
        Dim ReadOnlyFile As Boolean = False

        ' A newly created file is not examined. It is imported below using the DictFileFormat
        ' already set on TheDictionary.
        If Not FileExists(TheDictionary.DictFilePath, TheDictionary.DictFileName, SameFile, ReadOnlyFile) Then

            '9/4/18 Instead of offering to create a new dictionary, just create it without asking
            If Not CodeFileLibrary.CreateUserCodeFile(TheDictionary, TheCodeListOrDictionary,
                        System.Text.Encoding.GetEncoding(g_BaclinkConfig.DictionaryFileCodePage)) Then Return False

        Else

            '9/4/18 Try to ascertain the dictionary format
            Dim l_Delimiter As String

            If TheDictionary.DictFileName.Is_dBASE Then
                TheDictionary.DictFileFormat = DictionaryFileFormats.DBASE
            ElseIf TheDictionary.DictFileName.IsSQLite Then
                TheDictionary.DictFileFormat = DictionaryFileFormats.SQLite
            Else
                l_Delimiter = GuessDictionaryDelimiter(TheDictionary.DictFilePath & TheDictionary.DictFileName)
                If l_Delimiter = "," Then
                    TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Comma
                Else
                    TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab
                End If

                ' GuessDictionaryDelimiter returns only "," or a tab, so the first character is
                ' the delimiter.
                TheDictionary.DictFieldDelimiter = l_Delimiter.First
            End If

        End If

        ' Length that CALNEVIO codes are cut to when read from text files: 2 for specimen types, 3
        ' for organisms, 7 for antibiotics. Ward and other fields use their export field length.
        Select Case TheDictionary.DictFieldName
            Case CommonFields.Location.Ward
                l_FieldLength = g_BacLinkFields(g_FieldNumber.Location).ExportField.dbLength
            Case CommonFields.Specimen.SpecimenType
                l_FieldLength = 2
            Case CommonFields.Microbiology.Organism
                l_FieldLength = 3
            Case "ANTIBIOTIC"
                l_FieldLength = 7
            Case Else
                l_FieldLength = g_BacLinkFields(TheDictionary.DictFieldNumber).ExportField.dbLength
        End Select

        '9/4/18 Use a new generic function to import the dictionary
        Select Case TheDictionary.DictFileFormat

            Case DictionaryFileFormats.Text_Comma

                ImportTextDictionary(TheDictionaryHeaders, TheDictionaryCodes,
                    TheDictionary, TheCodeListOrDictionary, NUMCODESMAX,
                    l_FieldLength, l_CalnevioCode, TheDictionary.DictFieldDelimiter, l_BadDictionary,
                    IfValidDictionaryCheck, IfUpdateDictionary)

            ' If the tab reading finds the required fields missing, the same file is read again
            ' with a comma.
            Case DictionaryFileFormats.Text_Tab

                ImportTextDictionary(TheDictionaryHeaders, TheDictionaryCodes,
                    TheDictionary, TheCodeListOrDictionary, NUMCODESMAX,
                    l_FieldLength, l_CalnevioCode, TheDictionary.DictFieldDelimiter, l_BadDictionary,
                    IfValidDictionaryCheck, IfUpdateDictionary)

                'Try reading with the comma separator, just in case
                If l_BadDictionary Then
                    ' Clear the flag so that only the comma attempt decides the outcome.
                    l_BadDictionary = False

                    TheDictionary.DictFieldDelimiter = ","c

                    ImportTextDictionary(TheDictionaryHeaders, TheDictionaryCodes,
                        TheDictionary, TheCodeListOrDictionary, NUMCODESMAX,
                        l_FieldLength, l_CalnevioCode, TheDictionary.DictFieldDelimiter, l_BadDictionary,
                        IfValidDictionaryCheck, IfUpdateDictionary)

                    ' The format is switched to comma only when the second attempt succeeds.
                    If Not l_BadDictionary Then TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Comma

                End If


            Case DictionaryFileFormats.DBASE
                ' dBASE tables are read with the OEM encoding for the country code, not the text
                ' dictionary code page.
                Using TheDictionaryTable As New Reader(TheDictionary.DictFilePath & TheDictionary.DictFileName,
                                                       WindowsSystemDefaultOemEncoding(g_BaclinkConfig.CountryCode),
                                                       Nothing, False, False, Nothing)

                    'Redim TheDictionaryHeaders
                    ReDim TheDictionaryHeaders(TheDictionaryTable.Fields.Count - 1)

                    ' Entry 0 is left unset. The code field numbers are used only when above 0, so
                    ' position 0 never names a code field.
                    For t = 1 To TheDictionaryTable.Fields.Count - 1
                        TheDictionaryHeaders(t) = TheDictionaryTable.Fields(t).dbName.NullSafeString
                    Next t

                    'Find the code field numbers to set the proper code field names
                    FindCodeFields(TheDictionaryHeaders, TheDictionary,
                           TheCodeListOrDictionary, 0, l_BadDictionary, IfUpdateDictionary)

                    If l_BadDictionary Then Exit Select

                    ' Index 0 holds an empty entry so that codes are numbered from 1, as in the
                    ' text import.
                    Dim theResults = New List(Of DictionaryInfoEntry) From {New DictionaryInfoEntry()}

                    Dim l_FirstRecord As Dictionary(Of String, Object) = TheDictionaryTable.GetNextRecord(False, Nothing, False)
                    While (l_FirstRecord IsNot Nothing)
                        l_CalnevioCode = DatabaseHelper.NullSafeString(l_FirstRecord(TheDictionary.DictFieldNameCalnevioCode)).Trim

                        If TheDictionary.DictFieldNumLocalCode > 0 Then
                            l_LocalCode = DatabaseHelper.NullSafeString(l_FirstRecord(TheDictionary.DictFieldNameLocalCode))
                        End If

                        If TheDictionary.DictFieldNumDescription > 0 Then
                            l_Buffer = DatabaseHelper.NullSafeString(l_FirstRecord(TheDictionary.DictFieldNameDescription))
                        End If

                        ' Records with a blank local code are dropped, but a blank CALNEVIO code is
                        ' kept. If no local code column was found, l_LocalCode stays empty and
                        ' nothing is added.
                        If Not String.IsNullOrWhiteSpace(l_LocalCode) Then
                            Dim theNewInfoEntry = New DictionaryInfoEntry

                            theNewInfoEntry.DictCalnevioCode = l_CalnevioCode
                            theNewInfoEntry.DictLocalCode = l_LocalCode
                            theNewInfoEntry.DictFullText = l_Buffer

                            theResults.Add(theNewInfoEntry)
                        End If

                        l_FirstRecord = TheDictionaryTable.GetNextRecord(False, Nothing, False)
                    End While

                    'Redim TheDictionaryCodes
                    TheDictionaryCodes = theResults.ToArray

                End Using

        End Select

        'If the required fields were not found, something is wrong with the file
        If l_BadDictionary = True Then
            MsgBox(TheDictionary.DictFileName & vbCr & vbCr & TorroTec_Resources.Resources.TheDictionaryIsMissingSomeRequiredFields)

            Return False
        Else
            If Not IfValidDictionaryCheck Then

                'If this is the ANTIBIOTIC DICTIONARY, check the drug codes
                If TheDictionary.DictFieldName = "ANTIBIOTIC" Then
                    ' ReadOnlyFile is overwritten here, so the value returned by FileExists is not
                    ' passed on.
                    ReadOnlyFile = True
                    CheckValidCalnevioDrugs(ReadOnlyFile)
                End If

            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' The first line holds the headers. When IfValidDictionaryCheck is set or the headers lack
    ''' required fields, only the headers are read and TheDictionaryCodes is left as the caller set
    ''' it.
    ''' </summary>
    Private Sub ImportTextDictionary(ByRef TheDictionaryHeaders() As String,
                                  ByRef TheDictionaryCodes() As DictionaryInfoEntry,
                                  ByRef TheDictionary As DictionaryInfo, ByVal TheCodeListOrDictionary As CodeListDictionaryConfiguration.FormModes,
                                  ByVal NUMCODESMAX As Integer, ByVal l_CalnevioCodeSize As Integer,
                                  ByRef l_CalnevioCode As String, dictionaryDelimiter As String,
                                  ByRef l_BadDictionary As Boolean,
                                  ByVal IfValidDictionaryCheck As Boolean, ByVal IfUpdateDictionary As Boolean)

        Dim l_Institution As String
        Dim l_LocationType As String
        Dim l_CalnevioOrganismList() As String
        Dim l_Department As String
        Dim l_LocalCode As String
        Dim l_CalnevioOrganismType As String
        Dim l_AntibioticPrefix As String
        Dim l_Buffer As String

        Dim l_OrganismCodeList As String = vbNullString

        Dim l_SubStringStart, l_NumFields As Integer
        Dim intRow As Integer
        Dim l_FileLine As String
        Dim l_CalnevioOrganismBacLinkFlag As String

        ' The header line is counted too, so the line numbers in messages match the file.
        Dim l_LineNumber As Long = 0
        Using l_TextDictionary = New StreamReader(TheDictionary.DictFilePath & TheDictionary.DictFileName, System.Text.Encoding.GetEncoding(g_BaclinkConfig.DictionaryFileCodePage))

            'Process the field definitions lines
            If Not l_TextDictionary.EndOfStream Then

                l_FileLine = l_TextDictionary.ReadLine()
                l_LineNumber += 1

                ParseDelimitedLine(l_FileLine, dictionaryDelimiter, True, l_NumFields, TheDictionaryHeaders)

                'Find the code field numbers to set the proper code field names
                FindCodeFields(TheDictionaryHeaders, TheDictionary,
                               TheCodeListOrDictionary, l_NumFields, l_BadDictionary, IfUpdateDictionary)

                ' DictNumFields is set only when the file has a header line. An empty file leaves
                ' it and l_BadDictionary unchanged.
                TheDictionary.DictNumFields = l_NumFields
            End If

            If IfValidDictionaryCheck Then
                Return
            End If

            If l_BadDictionary Then
                Return
            End If

            'Find the host organisms only once, so get them now if this is the organisms
            If TheDictionary.DictFieldName = CommonFields.Microbiology.Organism Then
                l_OrganismCodeList = String.Empty

                ' The loop uses the global subscript, so the global is left past
                ' UBound(g_CalnevioOrganisms) when the loop ends.
                For g_SubscriptCalnevioOrganisms = 1 To UBound(g_CalnevioOrganisms)
                    With g_CalnevioOrganisms(g_SubscriptCalnevioOrganisms)
                        ' Builds one search string of "^" + code + type for every organism with
                        ' status "C". It is built once per import and searched for every row.
                        If .CalnevioOrganismStatus = "C" Then l_OrganismCodeList = l_OrganismCodeList & "^" & .CalnevioOrganismCode & .CalnevioOrganismType
                    End With
                Next
            End If

            Dim RowValues(0) As String
            Dim RowValuesCalnevioCode(0) As String
            Dim theResults = New List(Of DictionaryInfoEntry) From {New DictionaryInfoEntry()}

            'Process dictionary lines
            Do While Not l_TextDictionary.EndOfStream

                l_FileLine = l_TextDictionary.ReadLine()
                l_LineNumber += 1

                Try
                    If Not String.IsNullOrWhiteSpace(l_FileLine) Then

                        ParseDelimitedLine(l_FileLine, dictionaryDelimiter, True, l_SubStringStart, RowValues, l_NumFields)

                        'Get the code values - note l_CalnevioCode is populated by the calling proc. with the correct length. It is shared by several dictionaries.
                        If TheDictionary.DictFieldNumLocalCode > 0 AndAlso TheDictionary.DictFieldNumLocalCode <= UBound(RowValues) Then l_LocalCode = Trim(RowValues(TheDictionary.DictFieldNumLocalCode))

                        'Get Calnevio Code field values
                        'This needs special processing because the formats are different for organisms and specimen type
                        If TheDictionary.DictFieldName <> CommonFields.Microbiology.Organism Then
                            'Assume string has one value - check
                            If TheDictionary.DictFieldNumCalnevioCode > 0 AndAlso TheDictionary.DictFieldNumCalnevioCode <= UBound(RowValues) Then l_CalnevioCode = Trim(Left$(RowValues(TheDictionary.DictFieldNumCalnevioCode), l_CalnevioCodeSize))
                        Else
                            'Check to see if it has deliminators
                            If TheDictionary.DictFieldNumCalnevioCode > 0 AndAlso TheDictionary.DictFieldNumCalnevioCode <= UBound(RowValues) Then
                                'Field has only one entry
                                If InStr(RowValues(TheDictionary.DictFieldNumCalnevioCode), "^") = 0 Then
                                    l_CalnevioCode = Trim(Left$(RowValues(TheDictionary.DictFieldNumCalnevioCode), l_CalnevioCodeSize))
                                Else
                                    'Organism Calnevio code has delimited entries - check to see if more than one
                                    ParseDelimitedLine(RowValues(TheDictionary.DictFieldNumCalnevioCode), "^", True, l_SubStringStart, RowValuesCalnevioCode)

                                    ' Each "^"-separated organism code is cut to the field length
                                    ' and rejoined, and the last "^" is then removed. With length
                                    ' 3, "abcd^efg" becomes "abc^efg".
                                    l_CalnevioCode = vbNullString
                                    For intRow = 1 To UBound(RowValuesCalnevioCode)
                                        l_CalnevioCode = l_CalnevioCode & Trim(Left$(RowValuesCalnevioCode(intRow), l_CalnevioCodeSize)) & "^"
                                    Next
                                    l_CalnevioCode = Left$(l_CalnevioCode, Len(l_CalnevioCode) - 1)
                                End If
                            End If
                        End If

                        'Get the Description for the code from the dictionary, in the field the user has selected
                        If TheDictionary.DictFieldNumDescription > 0 AndAlso TheDictionary.DictFieldNumDescription <= UBound(RowValues) Then l_Buffer = Trim(RowValues(TheDictionary.DictFieldNumDescription))
                        l_CalnevioOrganismBacLinkFlag = vbNullString
                        l_CalnevioOrganismType = vbNullString

                        'Now process the rest of the fields in the dictionary - fields depend on the dictionary type
                        Select Case TheDictionary.DictFieldName

                            Case CommonFields.Location.Ward
                                'Now get the Calnevio Department code
                                If TheDictionary.DictFieldNumCalnevioDepartmentCode > 0 AndAlso TheDictionary.DictFieldNumCalnevioDepartmentCode <= UBound(RowValues) Then l_Department = Left$(RowValues(TheDictionary.DictFieldNumCalnevioDepartmentCode), g_BacLinkFields(g_FieldNumber.Department).ExportField.dbLength)
                                'Get Institution code
                                If TheDictionary.DictFieldNumCalnevioInstitutionCode > 0 AndAlso TheDictionary.DictFieldNumCalnevioInstitutionCode <= UBound(RowValues) Then l_Institution = Left$(RowValues(TheDictionary.DictFieldNumCalnevioInstitutionCode), g_BacLinkFields(g_FieldNumber.Institution).ExportField.dbLength)
                                'Get location type code
                                If TheDictionary.DictFieldNumCalnevioLocationType > 0 AndAlso TheDictionary.DictFieldNumCalnevioLocationType <= UBound(RowValues) Then l_LocationType = Left$(RowValues(TheDictionary.DictFieldNumCalnevioLocationType), g_BacLinkFields(g_FieldNumber.LocationType).ExportField.dbLength)

                            Case CommonFields.Specimen.SpecimenType
                                'Trap for null specimen codes; if this happens somehow then default it to 90
                                If TheDictionary.DictFieldNumCalnevioSpecimenTypeNumber > 0 AndAlso TheDictionary.DictFieldNumCalnevioSpecimenTypeNumber <= UBound(RowValues) Then l_CalnevioOrganismType = CStr(Val(RowValues(TheDictionary.DictFieldNumCalnevioSpecimenTypeNumber)))
                                ' Val turns non-numeric text into "0", so only an unread column is
                                ' blank here. A blank or a number above 999 becomes "90".
                                If String.IsNullOrWhiteSpace(l_CalnevioOrganismType) OrElse Val(l_CalnevioOrganismType) > 999 Then l_CalnevioOrganismType = "90"
                                ' The code from the CALNEVIO code column is replaced by the specimen
                                ' code for this number. Any exception from the lookup is caught
                                ' below, and the row is reported as invalid.
                                l_CalnevioCode = g_CalnevioSpecimens(CInt(Val(CStr(SpecimenTypeNumberListPositions(CInt(l_CalnevioOrganismType)))))).SpecimenCode

                            Case "ANTIBIOTIC"
                                ' The disk potency is everything from the fourth character of the
                                ' code on, kept in its original case. For "xyz_N30" the potency is
                                ' "_N30", the prefix is "XYZ_" and the stored code becomes "XYZ".
                                ' Four prefixes instead map to fixed codes.
                                l_CalnevioOrganismType = Mid(l_CalnevioCode, 4)
                                l_AntibioticPrefix = UCase(Left$(l_CalnevioCode, 4))
                                Select Case l_AntibioticPrefix
                                    Case "INDU"
                                        l_CalnevioCode = "INDUC_CLI"
                                    Case "CARB"
                                        l_CalnevioCode = "CARBAPENEM"
                                    Case "BETA", "ESBL"
                                        l_CalnevioCode = l_AntibioticPrefix
                                    Case Else
                                        l_CalnevioCode = Left$(l_AntibioticPrefix, 3)
                                End Select

                            Case CommonFields.Microbiology.Organism
                                ' The organism flag column is upper-cased, and each CALNEVIO
                                ' organism code is turned into its type.
                                ReDim l_CalnevioOrganismList(0)
                                l_CalnevioOrganismType = vbNullString

                                If TheDictionary.DictFieldNumCalnevioOrganismFlag > 0 AndAlso TheDictionary.DictFieldNumCalnevioOrganismFlag <= UBound(RowValues) Then l_CalnevioOrganismBacLinkFlag = UCase(RowValues(TheDictionary.DictFieldNumCalnevioOrganismFlag))

                                'Retrieve the Calnevio organism type for this code
                                ParseDelimitedLine(l_CalnevioCode, "^", False, 0, l_CalnevioOrganismList)
                                ' A code with no entries still gets one blank entry, so the loop
                                ' below runs once.
                                If UBound(l_CalnevioOrganismList) = 0 Then
                                    ReDim l_CalnevioOrganismList(1)
                                    l_CalnevioOrganismList(1) = vbNullString
                                End If

                                'Assemble the codes from the Calnevio dictionary so that the description is omitted
                                For g_SubscriptCalnevioDictionaryLines = 1 To UBound(l_CalnevioOrganismList)
                                    ' InStr returns 0 when the code is not in the list, so the
                                    ' start becomes 1 and the entry is skipped. Otherwise it
                                    ' points just past the "^": with a list entry "^abcX", the
                                    ' three code characters are followed by the type character X,
                                    ' which is why the type is read at start + 3.
                                    l_SubStringStart = InStr(l_OrganismCodeList, "^" & l_CalnevioOrganismList(g_SubscriptCalnevioDictionaryLines)) + 1
                                    If l_SubStringStart <> 1 Then l_CalnevioOrganismType = l_CalnevioOrganismType & Mid$(l_OrganismCodeList, l_SubStringStart + 3, 1) & "^"
                                Next

                                ' Remove the trailing "^" that follows the last type.
                                If l_CalnevioOrganismType <> vbNullString Then l_CalnevioOrganismType = Left$(l_CalnevioOrganismType, Len(l_CalnevioOrganismType) - 1)

                        End Select

                        ' Only the flag and the organism type are cleared per row. A value whose
                        ' column is missing from a short row keeps what the previous row set.
                        Dim theNewInfoEntry = New DictionaryInfoEntry()
                        theNewInfoEntry.DictCalnevioCode = l_CalnevioCode
                        theNewInfoEntry.DictLocalCode = l_LocalCode
                        theNewInfoEntry.DictFullText = l_Buffer

                        Select Case TheDictionary.DictFieldName
                            Case CommonFields.Location.Ward
                                theNewInfoEntry.DictCalnevioDepartmentCode = l_Department
                                theNewInfoEntry.DictCalnevioInstitutionCode = l_Institution
                                theNewInfoEntry.DictCalnevioLocationType = l_LocationType
                            Case CommonFields.Microbiology.Organism
                                theNewInfoEntry.DictCalnevioOrganismType = l_CalnevioOrganismType
                                theNewInfoEntry.DictCalnevioOrganismFlags = l_CalnevioOrganismBacLinkFlag
                            Case CommonFields.Specimen.SpecimenType
                                theNewInfoEntry.DictCalnevioSpecimenNumber = l_CalnevioOrganismType
                            Case "ANTIBIOTIC"
                                theNewInfoEntry.DictCalnevioDiskPotency = l_CalnevioOrganismType
                        End Select

                        theResults.Add(theNewInfoEntry)

                    End If

                Catch ex As Exception
                    'Invalid record - skip it.
                    RaiseEvent ConversionMessage(TorroTec_Resources.Resources.InvalidRecord & vbTab & TheDictionary.DictFileName & vbTab & TorroTec_Resources.Resources.Line & " " & l_LineNumber.ToString)
                    ' The row is reported and skipped, and the entries already read are kept.
                    Continue Do
                End Try

                ' Count - 1 leaves out the placeholder at index 0. With NUMCODESMAX = 500, reading
                ' stops once 500 codes are held. Zero or a negative value means no limit. Rows
                ' skipped by the Catch do not reach this check.
                If NUMCODESMAX > 0 AndAlso theResults.Count - 1 >= NUMCODESMAX Then
                    Exit Do
                End If
            Loop

            'Redim TheDictionaryCodes
            TheDictionaryCodes = theResults.ToArray

            If TheDictionary.DictFieldName = CommonFields.Microbiology.Organism Then l_OrganismCodeList = vbNullString

        End Using

    End Sub

    'Only the first line is examined.
    Private Function GuessDictionaryDelimiter(dictionaryFile As String) As String
        Dim firstLine As String

        Using dictionaryReader = New StreamReader(dictionaryFile, System.Text.Encoding.GetEncoding(g_BaclinkConfig.DictionaryFileCodePage))
            ' An empty file makes ReadLine return Nothing, which is treated as an empty line.
            firstLine = If(dictionaryReader.ReadLine, String.Empty)

            'Return the most likely dictionary delimiter
            If firstLine.Count(Function(c As Char) c = ","c) > firstLine.Count(Function(c As Char) c = vbTab.First) Then
                ' Equal counts, including none of either, choose the tab.
                Return ","
            End If

            Return vbTab
        End Using
    End Function

    ''' <summary>
    ''' Sets the delimiter, the format and the code field numbers from the header line only. A
    ''' missing file returns without changing targetDictionary.
    ''' </summary>
    Private Sub FindTextCodeFields(ByVal fileName As String, ByRef targetDictionary As DictionaryInfo)
        Dim l_BadDictionary As Boolean
        Dim l_FileLine As String
        Dim dictionaryDelimiter As String

        If Not File.Exists(fileName) Then Return

        'Guess the delimiter from the first line of the text file
        dictionaryDelimiter = GuessDictionaryDelimiter(fileName)

        If dictionaryDelimiter = "," Then
            targetDictionary.DictFieldDelimiter = ","c
            targetDictionary.DictFileFormat = DictionaryFileFormats.Text_Comma
        Else
            targetDictionary.DictFieldDelimiter = vbTab.First
            targetDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab
        End If

        Using textDictionary = New StreamReader(fileName, System.Text.Encoding.GetEncoding(g_BaclinkConfig.DictionaryFileCodePage))
            l_FileLine = textDictionary.ReadLine()

            'Field numbers start at 1, so put an empty entry first
            Dim l_EmptyFirstField(0) As String
            Dim l_Headers() As String = l_EmptyFirstField.Concat(l_FileLine.Split(dictionaryDelimiter.First)).ToArray

            'Find the code field numbers to set the proper code field names
            FindCodeFields(l_Headers, targetDictionary, CodeListDictionaryConfiguration.FormModes.SearchDictionary, l_Headers.Count - 1, l_BadDictionary, False)
        End Using

    End Sub

End Module
End Namespace
