Option Explicit On
Imports System.Text.RegularExpressions
Imports BacLink
Imports TorroTec
Imports TorroTec.String_Ext
Imports TorroTec.Misc

Namespace BacLink
Partial Module modImportRoutines
    Private Sub OpenDelimitedHeader(ByRef HeaderLine As String,
                                    ByRef SampleFileFields() As Type_ImportNormalFields,
                                    Optional ByVal predeterminedHeaderNames() As String = Nothing)

        ' Purpose  : Imports the header record so that spreadsheet fields
        '            can be linked to the corresponding internal database
        '            fields
        '
        ' Accepts  : HeaderLine - string containing the text for the header.
        '
        '            SampleFileFields() - Array containing the fields that can
        '                       be linked or discarded.
        '
        '            predeterminedHeaderNames() - when provided, its entries are treated as
        '                       full header names and are not split by the field delimiter.

        Dim l_LocLine As Integer
        Dim l_LocChar As Integer
        Dim l_DrugCount As Integer
        Dim l_DrugResultCount As Integer
        Dim l_MatchStatus As String
        Dim l_MatchedCode As String
        Dim l_CodeType As String
        Dim l_HeaderFieldList() As String
        Dim l_MessageString As String
        Dim l_HeaderName As String
        ReDim l_HeaderFieldList(0)
        Dim l_newimportfiledrugs() As Type_ImportAntibioticFields
        ReDim l_newimportfiledrugs(0)
        Dim l_ControlFields() As String = New String() {}
        Dim l_ValueOK As Boolean
        Dim l_ShowHeaderCharCodes As Boolean
        Dim l_LocalAntibioticText As String = String.Empty

        If predeterminedHeaderNames Is Nothing Then
            ReDim l_HeaderFieldList(0)
            ParseDelimitedLine(UCase(HeaderLine), g_BaclinkConfig.ImportFile.FieldDelimiter, True,
                                   0, l_HeaderFieldList, 0, True)
        Else
            ' Predetermined names are not upper-cased, which affects the case-sensitive
            ' comparisons in the fixed-sequence path.
            l_HeaderFieldList = predeterminedHeaderNames
        End If

        ' Redim record arrays
        ReDim SampleFileFields(UBound(l_HeaderFieldList))

        ' The character-code dump below runs only when this is True.
        l_ShowHeaderCharCodes = False

        ' Import HeaderLine
        For l_LocLine = 1 To UBound(l_HeaderFieldList)
            If l_HeaderFieldList(l_LocLine) = "" Then
                ' Blank headers get a placeholder so every column has a name. For example, an
                ' empty third column becomes "FIELD 3".
                l_HeaderFieldList(l_LocLine) = "FIELD " & CStr(l_LocLine)
            End If
            ' SampleFileFields is sized to the header bound, and slot 0 stays unset to match the
            ' one-based header list.
            SampleFileFields(l_LocLine).LocalFieldName = l_HeaderFieldList(l_LocLine)

            If l_ShowHeaderCharCodes Then
                l_HeaderName = l_HeaderFieldList(l_LocLine)
                l_MessageString = l_HeaderName & vbCr & vbCr
                For l_LocChar = 1 To Len(l_HeaderFieldList(l_LocLine))
                    l_MessageString = l_MessageString & CStr(Asc(Mid(l_MessageString, l_LocChar, 1))) & " "
                Next l_LocChar
                MsgBox(l_MessageString)
            End If

        Next l_LocLine

        ' Read the antibiotic column headings

        If g_BaclinkConfig.UseAntibioticDictionary = False Then

            ' Without the dictionary, g_ImportFileDrugs is left exactly as configured and is not
            ' trimmed.
            Exit Sub
        End If

        ' l_DrugResultCount becomes the final size of g_ImportFileDrugs. With no matches only slot
        ' 0 remains.
        l_DrugCount = 0
        l_DrugResultCount = 0 ' used for control field loop with PrilaLia

        l_MatchStatus = ""
        l_MatchedCode = ""
        l_CodeType = ""

        'if variable sequence then collect all matching field names for later read in, else -
        ' process every header column name 
        If g_BaclinkConfig.ImportFile.VariableSequence Then
            Dim c_locDrugCount As Integer
            Dim locLocalDrugCodeAddedToArray As Boolean
            Dim locLcoalDrugResultAddedToArray As Boolean

            'we need a temp array to be copied at the end
            'so we dont mess up the indexing
            ReDim l_newimportfiledrugs(UBound(g_ImportFileDrugs))
            For c_locDrugCount = 1 To UBound(g_ImportFileDrugs)
                locLocalDrugCodeAddedToArray = False
                locLcoalDrugResultAddedToArray = False
                For l_LocLine = 1 To UBound(l_HeaderFieldList)
                    If String.Equals(l_HeaderFieldList(l_LocLine), g_ImportFileDrugs(c_locDrugCount).DrugNameField,
                                     StringComparison.InvariantCultureIgnoreCase) Then

                        locLocalDrugCodeAddedToArray = True
                        ' The name and result of one configured drug share the next free slot,
                        ' which is kept only when that drug's result column is found.
                        l_DrugCount = l_DrugResultCount + 1
                        With l_newimportfiledrugs(l_DrugCount)
                            .DrugNameField = l_HeaderFieldList(l_LocLine)
                            .DrugTestMethod = g_ImportFileDrugs(c_locDrugCount).DrugTestMethod
                        End With
                    ElseIf String.Equals(l_HeaderFieldList(l_LocLine), g_ImportFileDrugs(c_locDrugCount).DrugResultField,
                                         StringComparison.InvariantCultureIgnoreCase) Then

                        locLcoalDrugResultAddedToArray = True
                        With l_newimportfiledrugs(l_DrugResultCount + 1)
                            .DrugResultField = l_HeaderFieldList(l_LocLine)
                        End With
                    End If
                    ' The first header that matches each name or result wins, and the scan for
                    ' this drug stops once both are found.
                    If locLocalDrugCodeAddedToArray AndAlso locLcoalDrugResultAddedToArray Then Exit For
                Next
                If locLcoalDrugResultAddedToArray Then
                    l_DrugResultCount = l_DrugResultCount + 1
                Else
                    l_newimportfiledrugs(l_DrugResultCount + 1) = Nothing
                End If
            Next
            'copy all matched entries from l_newimportfiledrugs
            For l_LocLine = 1 To l_DrugResultCount
                ' Only slots up to the result count are copied. Each copy replaces the whole
                ' configured entry, so only the name, test method and result field set above carry
                ' over. Names matched beyond the result count are dropped.
                g_ImportFileDrugs(l_LocLine) = l_newimportfiledrugs(l_LocLine)
            Next

        Else
            '   fixed sequence
            'Redim g_ImportFileDrugs to the maximum drug value
            ReDim Preserve g_ImportFileDrugs(105)


            ' g_ImportFileDrugs now has slots 1 to 105, so at most 105 columns can be matched.
            For l_LocLine = 1 To UBound(l_HeaderFieldList)
                l_ValueOK = False
                l_LocalAntibioticText = ""

                Select Case g_BaclinkConfig.ImportFile.FileFormat
                    Case BacLinkInputFileFormats.MicroscanLabPro
                        'get the drug name from the header
                        ParseDelimitedLine(l_HeaderFieldList(l_LocLine), " ", False,
                                           0, l_ControlFields, 0, True)
                        'Accept the MIC and CIM column headers and 
                        Select Case l_ControlFields(UBound(l_ControlFields))
                            ' The last token and the space before it are cut off. For example,
                            ' "NAME MIC" is 8 long, 8 - 3 - 1 = 4, which gives "NAME".
                            Case "MIC", "CIM"
                                'strip the MIC code and whitespace from the column name
                                l_LocalAntibioticText =
                                    Microsoft.VisualBasic.Left(l_HeaderFieldList(l_LocLine),
                                                               (Len(l_HeaderFieldList(l_LocLine)) -
                                                                Len(l_ControlFields(UBound(l_ControlFields))) - 1))
                            ' Other columns get empty text and are skipped below. l_ValueOK stays
                            ' False for this format only.
                            Case Else

                                'Ignore any other columns 
                                l_LocalAntibioticText = ""
                        End Select

                    Case BacLinkInputFileFormats.Vitek_Compact
                        'There are multiple mebers of the drug on this line so seperate them
                        'Create the new dc field and make sure to idetify the interpretation value (X of X-X) as the 
                        'one to match against the alternate field names on the CALNEVIO drug dictionary.

                        'Determine if the line we are working with has a brand name in it.
                        'Note this should happen before the drug is added to the list (ie global object)
                        ParseDelimitedLine(l_HeaderFieldList(l_LocLine), "-", False,
                                           0, l_ControlFields, 0, True)
                        ' Parsing is one-based, so a bound of 2 means exactly two parts, and "A-B"
                        ' yields "B". Any other count leaves the text empty and the column is
                        ' skipped.
                        If UBound(l_ControlFields) = 2 Then
                            l_LocalAntibioticText = l_ControlFields(2)
                        End If
                        l_ValueOK = True
                    Case Else
                        l_LocalAntibioticText = l_HeaderFieldList(l_LocLine)
                        l_ValueOK = True
                End Select

                'You need to check to see if the column is already used by the base fields
                'and if so skip testing it against the antibiotic dictionary. 
                If g_BacLinkFields.Skip(1).Any(Function(bacLinkField) bacLinkField.ImportField.LocalFieldName = l_LocalAntibioticText) Then
                    Continue For
                End If

                'Interpretation columns are picked up together with their drug value column
                If BacLinkInputFileFormats.PrilaLia_Exports.Contains(g_BaclinkConfig.ImportFile.FileFormat) AndAlso
                   PrilaLia_InterpretationColumnRegex.IsMatch(l_LocalAntibioticText) Then
                    ' These columns are attached to their value column after that column matches,
                    ' below.
                    Continue For

                ElseIf Not String.IsNullOrEmpty(l_LocalAntibioticText) Then
                    'string to match against the drug dictionary is always checked
                    ' from the appropriate field in the drug dictionary file, NOT
                    ' from just a local drug code as it reads an import file
                    l_MatchedCode = WhoMatching(l_LocalAntibioticText, m_AntibioticDictionaryEntries,
                                                m_MasterAntibioticDictionaryEntries, l_MatchStatus, 0, "ANTIBIOTIC",
                                                "", "", "",
                                                False, "", l_CodeType, l_ValueOK)

                    ' Only matched columns take a slot, so slots fill in header order with no
                    ' gaps.
                    If l_MatchedCode <> "" Then
                        'increment, unless from fixed field
                        l_DrugResultCount = l_DrugResultCount + 1

                        ' The match status from WhoMatching arrives in AddMatchedDrug as the
                        ' potency argument.
                        AddMatchedDrug(l_DrugResultCount, l_MatchedCode, l_MatchStatus, l_HeaderFieldList(l_LocLine))

                        If BacLinkInputFileFormats.PrilaLia_Exports.Contains(g_BaclinkConfig.ImportFile.FileFormat) Then
                            'Set the Matched drug result qulaitative column as necessary
                            Dim drugQualResultColumn = String.Format("INT_{0}", l_MatchedCode)
                            ' Skip(1) drops the unused slot 0, so the zero-based IndexOf plus one
                            ' gives the header column number again. Not found gives -1 + 1 = 0.
                            ' For example, a match at header slot 4 has list index 3 and yields 4.
                            Dim columnId = l_HeaderFieldList.Skip(1).ToList.IndexOf(drugQualResultColumn) + 1
                            If columnId > 0 Then
                                With g_ImportFileDrugs(l_DrugResultCount)
                                    .DrugQualResultField = drugQualResultColumn
                                    .DrugQualResultFieldNumber = columnId
                                End With
                            End If
                        End If
                    End If
                End If
            Next l_LocLine
        End If

        ' Redim to get rid of extra fields
        ReDim Preserve g_ImportFileDrugs(l_DrugResultCount)
    End Sub

    ''' <summary>
    ''' Fills a slot reserved by OpenDelimitedHeader with the matched code and the header column,
    ''' then sets fields by file format. Test method is set only for MicroScan, Vitek and SENAITE.
    ''' Potency is not set for MicroScan or Vitek.
    ''' </summary>
    Private Sub AddMatchedDrug(locLocalDrugResultCount As Integer, l_DrugCode As String, l_potency As String, drugHeaderName As String)
        With g_ImportFileDrugs(locLocalDrugResultCount)
            .DrugCalnevioCode = l_DrugCode
            .DrugResultField = drugHeaderName

            Select Case g_BaclinkConfig.ImportFile.FileFormat
                Case BacLinkInputFileFormats.MicroscanLabPro
                    .DrugTestMethod = 1
                    ' For example, "NAME MIC" becomes "NAME Interpretation". A CIM header has no "
                    ' MIC", so it stays unchanged.
                    .DrugQualResultField = drugHeaderName.Replace(" MIC", " Interpretation")

                Case BacLinkInputFileFormats.Vitek_Compact
                    'drug name and value are the entire string, so pick up the drug code
                    'from the interpreted value.
                    .DrugTestMethod = 1
                    .DrugQualResultField = String.Empty

                Case BacLinkInputFileFormats.SENAITE
                    'drug code is the wvoice code.  Force Quant results and blank out unused fields
                    .DrugTestMethod = 0
                    .DrugCalnevioPotency = l_potency
                    .DrugQualResultField = String.Empty

                Case BacLinkInputFileFormats.PrilaLia_Text, BacLinkInputFileFormats.PrilaLia_Excel
                    ' For example, "VALUE_X" gives "INT_X". OpenDelimitedHeader then replaces this
                    ' if an INT_ column named after the matched code is present.
                    .DrugQualResultField = drugHeaderName.Replace("VALUE_", "INT_")
                    .DrugCalnevioPotency = l_potency

                Case Else
                    .DrugCalnevioPotency = l_potency

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Cuts one fixed-width record into LOCALVALUE, indexed by each field's LocalFieldNumber or
    ''' drug field number. LOCALVALUE must be large enough for every one of those numbers. Fields
    ''' with start position 0 are skipped and keep their previous value.
    ''' </summary>
    Private Sub ParseFixedColumns(ByRef DDDD As String, ByRef LOCALVALUE As String())
        Const MY_PROC_NAME As String = "ParseFixedColumns"

        On Error GoTo PROC_ERR
        Dim l_FieldCount As Integer
        Dim l_LocDrugCount As Integer
        Dim l_ErrProcessing As Boolean

        'Import demographic field values
        For l_FieldCount = 1 To UBound(g_BacLinkFields)
            With g_BacLinkFields(l_FieldCount).ImportField
                ' Mid is one-based, and a start past the end of the record gives an empty string.
                If .LocalStartPosition Then
                    LOCALVALUE(.LocalFieldNumber) =
                        Trim(Mid(DDDD, .LocalStartPosition, .LocalFieldLength))

                    If LOCALVALUE(.LocalFieldNumber) Is Nothing Then LOCALVALUE(.LocalFieldNumber) = ""

                    ' NUL characters are replaced after the first trim, so the value is trimmed
                    ' again.
                    If InStr(LOCALVALUE(.LocalFieldNumber), vbNullChar) Then
                        Misc.ReplaceAsciiZero(LOCALVALUE(.LocalFieldNumber))
                        LOCALVALUE(.LocalFieldNumber) =
                            Trim(LOCALVALUE(.LocalFieldNumber))
                    End If
                End If
            End With
        Next l_FieldCount

        'Next, import drug names and values
        For l_LocDrugCount = 1 To UBound(g_ImportFileDrugs)
            'Fill in the local drug field array structure
            With g_ImportFileDrugs(l_LocDrugCount)
                If .DrugNameStartPosition Then
                    LOCALVALUE(.DrugNameFieldNumber) =
                        Trim(Mid(DDDD, .DrugNameStartPosition,
                                 .DrugNameLength))
                    If InStr(LOCALVALUE(.DrugNameFieldNumber), vbNullChar) Then
                        Misc.ReplaceAsciiZero(LOCALVALUE(.DrugNameFieldNumber))
                        LOCALVALUE(.DrugNameFieldNumber) =
                            Trim(LOCALVALUE(.DrugNameFieldNumber))
                    End If
                End If

                If .DrugResultStartPosition Then
                    LOCALVALUE(.DrugResultFieldNumber) =
                        Trim(Mid(DDDD, .DrugResultStartPosition,
                                 .DrugResultLength))
                    If InStr(LOCALVALUE(.DrugResultFieldNumber), vbNullChar) Then
                        Misc.ReplaceAsciiZero(LOCALVALUE(.DrugResultFieldNumber))
                        LOCALVALUE(.DrugResultFieldNumber) =
                            Trim(LOCALVALUE(.DrugResultFieldNumber))
                    End If
                End If

            End With
        Next l_LocDrugCount
        Exit Sub
PROC_ERR:
        ' The handler's result is stored in g_UserCancelConversion. LOCALVALUE is left partly
        ' filled.
        SystemErrorHandler(Err.Number, Err.Description, MY_PROC_NAME, MODULE_NAME, True, l_ErrProcessing)
        g_UserCancelConversion = l_ErrProcessing
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Works like ParseFixedColumns, but each value goes to the same index as its field in
    ''' locFileFields.
    ''' </summary>
    Public Sub ParseFixedRecordAllFields(ByRef DDDD As String,
                                         ByRef locFileFields() As Type_ImportNormalFields,
                                         ByRef TheParsedValues() As String)

        Dim locFieldCount As Integer
        ' The array is recreated on each call, so slot 0 and fields without a start position are
        ' Nothing, not "".
        ReDim TheParsedValues(UBound(locFileFields))
        'Import demographic field values
        For locFieldCount = 1 To UBound(locFileFields)
            With locFileFields(locFieldCount)
                If .LocalStartPosition Then
                    TheParsedValues(locFieldCount) =
                        Trim(Mid(DDDD, .LocalStartPosition,
                                 .LocalFieldLength))
                    If InStr(TheParsedValues(locFieldCount), vbNullChar) Then
                        Misc.ReplaceAsciiZero(TheParsedValues(locFieldCount))
                        TheParsedValues(locFieldCount) =
                            Trim(TheParsedValues(locFieldCount))
                    End If
                End If
            End With
        Next locFieldCount
        Exit Sub
    End Sub

    ''' <summary>
    ''' When CheckDictionary is False, this validates the configured import drugs. When True, it
    ''' validates the antibiotic dictionary entries and rebuilds the marker code lists. Codes that
    ''' are not found are gathered in l_ErrorCode, one per line.
    ''' </summary>
    Private Sub CheckValidCalnevioDrugs(ByRef CheckDictionary As Boolean)

        Const MY_PROC_NAME As String = "CheckValidCalnevioDrugs"
        Dim l_ErrProcessing As Boolean
        Dim l_DefaultMessage As String
        Dim l_ErrorCode As String = String.Empty
        On Error GoTo PROC_ERR

        Dim l_DrugCount As Integer

        l_DefaultMessage =
            TorroTec_Resources.Resources.TheFollowingCALNEVIOAntibioticsWereNotRecognized & CStr(vbCr)

        If CheckDictionary = False Then
            l_ErrorCode = ""

            'Fill in the local drug field array structure
            For l_DrugCount = 1 To UBound(g_ImportFileDrugs)
                Select Case g_ImportFileDrugs(l_DrugCount).DrugCalnevioCode
                    Case String.Empty
                        'do nothing
                    Case Else

                        Dim drugsView As DataView
                        ' Version "A" codes are WHON4 codes. Each one that is found is replaced by
                        ' its WHON5 code and potency, so later steps see WHON5 codes.
                        If g_BaclinkConfig.Version = "A" Then
                            drugsView = New DataView(g_AntibioticsTable)
                            drugsView.RowFilter = String.Format("[WHON4_CODE] = '{0}'",
                                                                g_ImportFileDrugs(l_DrugCount).DrugCalnevioCode.EscapeRowFilterTerm)

                            Using matchView As DataView = drugsView
                                If matchView.Count = 0 Then
                                    If Not String.IsNullOrEmpty(l_ErrorCode) Then
                                        l_ErrorCode = l_ErrorCode & vbCr
                                    End If

                                    l_ErrorCode = l_ErrorCode & g_ImportFileDrugs(l_DrugCount).DrugCalnevioCode
                                Else

                                    g_ImportFileDrugs(l_DrugCount).DrugCalnevioCode =
                                        DatabaseHelper.NullSafeString(matchView.Item(0).Item("WHON5_CODE"))
                                    g_ImportFileDrugs(l_DrugCount).DrugCalnevioPotency =
                                        DatabaseHelper.NullSafeString(matchView.Item(0).Item("POTENCY"))
                                End If
                            End Using

                        Else
                            'if not a user-defined local field, check validity against CALNEVIO antibiotic table
                            If UCase(Microsoft.VisualBasic.Left(g_ImportFileDrugs(l_DrugCount).DrugCalnevioCode, 1)) <> "X" Then
                                ' Codes beginning with X, in either case, are user-defined and are
                                ' not looked up.
                                drugsView = New DataView(g_AntibioticsTable)
                                drugsView.RowFilter = String.Format("[WHON5_CODE] = '{0}'",
                                                                    g_ImportFileDrugs(l_DrugCount).DrugCalnevioCode.EscapeRowFilterTerm)
                                Using matchView As DataView = drugsView
                                    If matchView.Count = 0 Then
                                        If Not String.IsNullOrEmpty(l_ErrorCode) Then
                                            l_ErrorCode = l_ErrorCode & vbCr
                                        End If
                                        l_ErrorCode = l_ErrorCode & g_ImportFileDrugs(l_DrugCount).DrugCalnevioCode
                                    End If
                                End Using
                            End If
                        End If
                End Select
            Next l_DrugCount
            l_DefaultMessage =
                l_DefaultMessage &
                TorroTec_Resources.Resources.ReviewTheAntibioticConfigurationAndMakeAnyNeededCorrections &
                vbCr & vbCr

        Else
            ' Check the CALNEVIO database codes against the Antibiotic Dictionary
            ' Does the antibiotic dictionary exactly match the dictionary that
            ' CALNEVIO uses?
            ReDim Preserve m_BETACODES(0)
            ' The four marker lists are cut back to slot 0 so each call rebuilds them. Local codes
            ' are added from index 1.
            ReDim Preserve m_ESBLCODES(0)
            ReDim Preserve m_InducibleClindamycinCodes(0)
            ReDim Preserve m_CarbapenemaseCodes(0)
            For l_DrugCount = 1 To UBound(m_AntibioticDictionaryEntries)
                Select Case m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioCode
                    ' Blank and "0" mappings are neither collected nor checked.
                    Case "", "0"
                        'Do nothing
                    Case "BETA"
                        ReDim Preserve m_BETACODES(UBound(m_BETACODES) + 1)
                        m_BETACODES(UBound(m_BETACODES)) =
                            m_AntibioticDictionaryEntries(l_DrugCount).DictLocalCode
                    Case "ESBL"
                        ReDim Preserve m_ESBLCODES(UBound(m_ESBLCODES) + 1)
                        m_ESBLCODES(UBound(m_ESBLCODES)) =
                            m_AntibioticDictionaryEntries(l_DrugCount).DictLocalCode
                    Case "INDUC_CLI"
                        ReDim Preserve m_InducibleClindamycinCodes(UBound(m_InducibleClindamycinCodes) + 1)
                        m_InducibleClindamycinCodes(UBound(m_InducibleClindamycinCodes)) =
                            m_AntibioticDictionaryEntries(l_DrugCount).DictLocalCode
                    Case "CARBAPENEM"
                        ReDim Preserve m_CarbapenemaseCodes(UBound(m_CarbapenemaseCodes) + 1)
                        m_CarbapenemaseCodes(UBound(m_CarbapenemaseCodes)) =
                            m_AntibioticDictionaryEntries(l_DrugCount).DictLocalCode
                    Case Else
                        ' In dictionary version "A", each entry that is found takes its WHON5
                        ' code, disk potency and name from the table.
                        If g_BaclinkConfig.AntibioticDictionary.DictVersion = "A" Then
                            'can the drug be matched to the selected customized dictionary
                            Dim drugsView = New DataView(g_AntibioticsTable)
                            drugsView.RowFilter = String.Format("[WHON4_CODE] = '{0}'",
                                                                m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioCode.EscapeRowFilterTerm)
                            Using matchView As DataView = drugsView
                                If matchView.Count = 0 Then
                                    'If no match then put in the error message
                                    If Not String.IsNullOrEmpty(l_ErrorCode) Then
                                        l_ErrorCode &= vbCr
                                    End If
                                    l_ErrorCode = l_ErrorCode & m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioCode
                                Else
                                    'If drug matches both the default and customized dictionary
                                    ' then change the drug identified to the new calnevio code

                                    With m_AntibioticDictionaryEntries(l_DrugCount)
                                        .DictCalnevioCode = DatabaseHelper.NullSafeString(matchView.Item(0).Item("WHON5_CODE"))
                                        .DictCalnevioDiskPotency = DatabaseHelper.NullSafeString(matchView.Item(0).Item("POTENCY"))
                                        .DictCalnevioAntibioticName = DatabaseHelper.NullSafeString(matchView.Item(0).Item("ANTIBIOTIC"))
                                    End With
                                End If
                            End Using
                        Else
                            'if not a user-defined local field, check validity against CALNEVIO antibiotic table
                            If UCase(Microsoft.VisualBasic.Left(m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioCode, 1)) <> "X" Then
                                Dim drugsView = New DataView(g_AntibioticsTable)
                                drugsView.RowFilter = String.Format("[WHON5_CODE] = '{0}'",
                                                                    m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioCode.EscapeRowFilterTerm)
                                Using matchView As DataView = drugsView
                                    If matchView.Count = 0 Then
                                        'If no match then put in the error message
                                        If Not String.IsNullOrEmpty(l_ErrorCode) Then
                                            l_ErrorCode &= vbCr
                                        End If
                                        l_ErrorCode = l_ErrorCode & m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioCode
                                    Else
                                        ' Only the name is taken here. The code and potency stay
                                        ' as they are in the dictionary.
                                        m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioAntibioticName = DatabaseHelper.NullSafeString(matchView.Item(0).Item("ANTIBIOTIC"))
                                    End If
                                End Using
                            Else
                                ' User-defined local code: use the code as the name
                                m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioAntibioticName =
                                    m_AntibioticDictionaryEntries(l_DrugCount).DictCalnevioCode
                            End If
                        End If

                End Select
            Next l_DrugCount
            l_DefaultMessage =
                l_DefaultMessage &
                TorroTec_Resources.Resources.ReviewTheAntibioticConfigurationAndMakeAnyNeededCorrections &
                vbCr & vbCr

        End If
        If Not String.IsNullOrEmpty(l_ErrorCode) Then
            If Not g_BatchMode Then MsgBox(l_DefaultMessage & l_ErrorCode, MsgBoxStyle.Exclamation) Else Console.WriteLine(l_DefaultMessage & l_ErrorCode)
        End If
        ' After a version "A" run the dictionary codes are WHON5 codes. The flag switches to "B"
        ' so a later call checks them as WHON5 instead of mapping them again. This runs on both
        ' branches, including when CheckDictionary is False, and that branch tests
        ' g_BaclinkConfig.Version rather than this flag.
        If g_BaclinkConfig.AntibioticDictionary.DictVersion = "A" Then g_BaclinkConfig.AntibioticDictionary.DictVersion = "B"
        Exit Sub
PROC_ERR:
        SystemErrorHandler(Err.Number, Err.Description, MY_PROC_NAME, MODULE_NAME, True, l_ErrProcessing)
        g_UserCancelConversion = l_ErrProcessing
        Exit Sub
        Resume
    End Sub

End Module

End Namespace
