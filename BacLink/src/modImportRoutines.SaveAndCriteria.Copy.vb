' Writes one imported isolate into SQLite and filters isolates against user criteria.
' SaveIsolateSQLite fills a caller-prepared insert command with one parameter per exported field
' and one per antibiotic slot, runs it, and drives the conversion progress display through events
' and shared flags. CalculateStartEndAge turns the age criterion's text bounds into years.
' CheckTextAndDateCriteria uses those bounds when it tests each criterion against the current
' field values, combining the results in AND or OR mode. LikePattern escapes criterion text so
' that the Like operator treats only * as a wildcard.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports TorroTec
Imports TorroTec.CommonFields
Imports TorroTec.CommonFunctions
Imports TorroTec.CommonSettings
Imports TorroTec.CommonTime

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Binds the current field values and antibiotic results to insertCmd by parameter name and
    ''' executes it once per isolate; the command text and connection must already be set up by the
    ''' caller.
    ''' </summary>
    Private Sub SaveIsolateSQLite(l_NarmsEquiv As String,
                                  l_NarmsPlateCfg As String,
                                  l_NarmsRslt As String,
                                  insertCmd As SQLiteCommand)


        ' This shared running count decides which progress events fire below, so it is incremented
        ' before the insert.
        ImportedIsolateCount += 1

        ' The array must hold every exported field plus 105 antibiotic parameters. With 20
        ' included fields this gives 20 + 105 - 1 = 124, and ReDim below creates indices 0 to 124,
        ' which is 125 slots.
        Dim parameterCount As Integer = (From x In g_BacLinkFields.Skip(1) Where x.ImportField.IncludeInExport = True).Count + 105 - 1

        Dim insertCmdParameters() As SQLiteParameter
        ReDim insertCmdParameters(parameterCount)

        Dim cmdParamCounter As Integer = 0

        ' The same filter is used here as in the count above, so the loop fills exactly the field
        ' slots, in the order of g_BacLinkFields. The first element is skipped in both places.
        For Each Item In (From x In g_BacLinkFields.Skip(1) Where x.ImportField.IncludeInExport = True)
            Select Case Item.ExportField.dbType
                Case "DATE"
                    ' Date.MinValue marks an unset date and is stored as a database null rather
                    ' than as the minimum date.
                    If Item.ImportField.CurrentCalnevioDate <> Date.MinValue Then
                        insertCmdParameters(cmdParamCounter) = (New System.Data.SQLite.SQLiteParameter(Item.ExportField.dbName.ToParameterName, Item.ImportField.CurrentCalnevioDate))
                    Else
                        insertCmdParameters(cmdParamCounter) = (New System.Data.SQLite.SQLiteParameter(Item.ExportField.dbName.ToParameterName, Value:=DBNull.Value))
                    End If
                Case "BOOLEAN"
                    insertCmdParameters(cmdParamCounter) = (New System.Data.SQLite.SQLiteParameter(Item.ExportField.dbName.ToParameterName, Item.ImportField.CurrentCalnevioBoolean))
                Case Else
                    ' Null and empty text are both written as database null, so an empty string is
                    ' never stored.
                    If String.IsNullOrEmpty(Item.ImportField.CurrentCalnevioText) Then
                        insertCmdParameters(cmdParamCounter) = (New System.Data.SQLite.SQLiteParameter(Item.ExportField.dbName.ToParameterName, Value:=DBNull.Value))
                    Else
                        insertCmdParameters(cmdParamCounter) = (New System.Data.SQLite.SQLiteParameter(Item.ExportField.dbName.ToParameterName, Item.ImportField.CurrentCalnevioText))
                    End If
            End Select
            cmdParamCounter += 1
        Next

        'Antibiotic results: missing results are stored as null
        For intIndex = 1 To 105
            ' Slots ABX1 to ABX105 are always bound. Element 0 of m_ExportAntibioticResults is
            ' never read, and any slot at or beyond its Count, or with a blank result, becomes
            ' null.
            If (intIndex < m_ExportAntibioticResults.Count) AndAlso (Not String.IsNullOrWhiteSpace(m_ExportAntibioticResults(intIndex).ResultTestResult)) Then
                insertCmdParameters(cmdParamCounter) = (New System.Data.SQLite.SQLiteParameter($"ABX{intIndex}".ToParameterName, m_ExportAntibioticResults(intIndex).ResultTestResult))
            Else
                insertCmdParameters(cmdParamCounter) = (New System.Data.SQLite.SQLiteParameter($"ABX{intIndex}".ToParameterName, Value:=DBNull.Value))
            End If
            cmdParamCounter += 1
        Next intIndex

        ' Clearing first removes the previous isolate's parameters, because the same command
        ' object is reused for each row.
        insertCmd.Parameters.Clear()
        insertCmd.Parameters.AddRange(insertCmdParameters)
        insertCmd.ExecuteNonQuery()

        ' In batch mode nothing is shown. Otherwise the first three rows are displayed in full,
        ' the fourth opens the progress form, and later rows only update the count. A count of 0
        ' or less matches no case.
        If Not g_BatchMode Then
            Select Case ImportedIsolateCount
                Case Is >= 5
                    ' AndAlso binds tighter than OrElse, so the count updates at every row from 5
                    ' to 9, every 10th row below 100, every 100th below 1000, and every 1000th
                    ' after that. For example, 50 and 200 update, but 47 and 150 do not.
                    If (ImportedIsolateCount < 10) OrElse (ImportedIsolateCount < 100) AndAlso (ImportedIsolateCount Mod 10 = 0) OrElse (ImportedIsolateCount < 1000) AndAlso (ImportedIsolateCount Mod 100 = 0) OrElse (ImportedIsolateCount Mod 1000 = 0) Then
                        RaiseEvent ConversionRowCountUpdate(ImportedIsolateCount)
                    End If
                ' Each of the first three isolates is handed to the display. The conversion timer
                ' is paused for the whole hand-off and restarted only after the display signals
                ' completion.
                Case 1 To 3
                    RaiseEvent ConversionRowCountUpdate(ImportedIsolateCount)
                    ImportScreenRecord()

                    g_ConversionTimer.Stop()
                    RaiseEvent ConversionInitialIsolateDisplay(ImportedIsolateCount, ConversionSampleDataTable, ConversionSampleAntibioticDataTable)

                    ' This blocks the import thread, polling every 50 ms, until a handler of the
                    ' display event sets g_ConversionProgressLoadCompleted. If the flag is never
                    ' set, the import hangs here.
                    Do Until g_ConversionProgressLoadCompleted
                        System.Threading.Thread.Sleep(50)
                    Loop
                    ' The flag is reset so that the wait for the next displayed isolate blocks
                    ' again.
                    g_ConversionProgressLoadCompleted = False

                    g_ConversionTimer.Start()

                    ' The cancel flags are checked only after the display wait; the insert for
                    ' this row has already been executed.
                    If g_SystemCancelConversion = True OrElse g_UserCancelConversion Then
                        Exit Sub
                    End If
                ' The progress form is raised once, at the fourth isolate, and the count is sent
                ' only after the form reports that it has loaded.
                Case 4
                    RaiseEvent ShowConversionProgressFormEvent()
                    Do Until g_ConversionProgressLoadCompleted
                        System.Threading.Thread.Sleep(50)
                    Loop
                    RaiseEvent ConversionRowCountUpdate(ImportedIsolateCount)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Finds the first criterion, from index 1 upward, that points at the Origin.Age field and
    ''' converts its start and end text into years. If no such criterion exists, TheStartAge and
    ''' TheEndAge keep the values passed in.
    ''' </summary>
    Private Sub CalculateStartEndAge(ByRef TheCriteria() As Criteria,
                                     ByRef TheBacLinkFields() As Type_ImportExportFields,
                                     ByRef TheStartAge As Single,
                                     ByRef TheEndAge As Single)
        Dim I As Integer
        Dim Temp As Integer

        ' Index 0 of the criteria array is not used. A VariableFieldNumber of -1 marks a criterion
        ' with no field and is skipped.
        For I = 1 To UBound(TheCriteria)
            If TheCriteria(I).VariableFieldNumber <> -1 Then
                If TheBacLinkFields(TheCriteria(I).VariableFieldNumber).ExportField.dbName = Origin.Age Then
                    ' Val reads the leading number, and assigning it to the Integer Temp rounds
                    ' away any fraction. The last letter, in either case, picks the unit: "6m"
                    ' gives 6/12 = 0.5, "3w" gives 3/52 ≈ 0.058, "10d" gives 10/365, and "2" or
                    ' "2y" gives 2 years.
                    Temp = Val(TheCriteria(I).StartAge)
                    Select Case LCase(Right(TheCriteria(I).StartAge, 1))
                        Case "m"
                            TheStartAge = Temp / 12
                        Case "d"
                            TheStartAge = Temp / 365
                        Case "w"
                            TheStartAge = Temp / 52
                        Case Else
                            TheStartAge = Temp
                    End Select
                    Temp = Val(TheCriteria(I).EndAge)
                    Select Case LCase(Right(TheCriteria(I).EndAge, 1))
                        Case "m"
                            TheEndAge = Temp / 12
                        Case "d"
                            TheEndAge = Temp / 365
                        Case "w"
                            TheEndAge = Temp / 52
                        Case Else
                            TheEndAge = Temp
                    End Select
                    ' Only the first age criterion sets the range.
                    Exit For
                End If
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Tests the current isolate's field values against criteria 1 to UBound. The result is
    ''' returned through IfMeetsTextAndDateCriteria, whose incoming value acts as the starting
    ''' state. The age range should come from CalculateStartEndAge, which converts ages the same
    ''' way.
    ''' </summary>
    Private Sub CheckTextAndDateCriteria(ByRef TheCriteria() As Criteria,
                                         ByRef TheOrCriteria As Boolean,
                                         ByRef TheDataFields() As Type_ImportExportFields,
                                         ByRef IfMeetsTextAndDateCriteria As Boolean,
                                         ByRef TheAgeStartValue As Single,
                                         ByRef TheAgeEndValue As Single)

        Dim StartOfString As Boolean = False
        Dim EndOfString As Boolean = False
        Dim I As Integer
        Dim J As Integer
        Dim l_MeetsMySQLCriteriaVaries As Boolean
        Dim l_DataFieldText As String = String.Empty 'Temporary storage for current data field text
        Dim Temp As Integer
        Dim TempAgeValue As Single
        Dim l_CriteriaExistsInDataField As Boolean
        Dim l_Section As Object
        Dim l_SubStr As String = String.Empty
        Dim l_ExportFieldName As String = String.Empty 'Temporary storage for active field name
        Dim l_ExportFieldType As String = String.Empty 'Temporary storage for active field type
        Dim l_CriteriaMeetCheckInvalid As Boolean 'True: stop checking the remaining criteria
        Dim l_DataFieldText_DoubleByte As String = String.Empty

        Dim l_TempCriteria As Criteria

        ' In AND mode the result can only be turned off, so a False seed always stays False. In OR
        ' mode each criterion overwrites it. With no criteria the seed is returned unchanged.
        l_MeetsMySQLCriteriaVaries = IfMeetsTextAndDateCriteria

        l_CriteriaMeetCheckInvalid = False

        For I = 1 To UBound(TheCriteria)
            l_TempCriteria = TheCriteria(I)

            l_ExportFieldName = TheDataFields(l_TempCriteria.VariableFieldNumber).ExportField.dbName
            l_ExportFieldType = TheDataFields(l_TempCriteria.VariableFieldNumber).ExportField.dbType

            Select Case l_ExportFieldType
                Case "TEXT"
                    ' Text is cut to the export column length before comparison, so criteria are
                    ' matched against the value as it would be stored. Double-byte systems use
                    ' LeftDoubleByte for the cut.
                    With TheDataFields(l_TempCriteria.VariableFieldNumber)
                        'If Valid, Check form the usable length of the text
                        If Not g_DoubleByteSystem Then
                            l_DataFieldText = Left(.ImportField.CurrentCalnevioText, .ExportField.dbLength)
                        Else
                            'Import database uses double byte characters, char count = half
                            l_DataFieldText_DoubleByte = LeftDoubleByte(.ImportField.CurrentCalnevioText, .ExportField.dbLength)
                            l_DataFieldText = l_DataFieldText_DoubleByte
                        End If
                    End With
                Case "DATE"
                    ' A date field is reduced to a non-empty marker only so the emptiness test
                    ' below treats an unset date, Nothing or Date.MinValue, as missing.
                    If TheDataFields(l_TempCriteria.VariableFieldNumber).ImportField.CurrentCalnevioDate <> Nothing Then
                        l_DataFieldText = "exists"
                    Else
                        l_DataFieldText = String.Empty
                    End If
                Case Else
                    l_DataFieldText = TheDataFields(l_TempCriteria.VariableFieldNumber).ImportField.CurrentCalnevioText
            End Select

            ' An empty value never matches. Whether that excludes the isolate then depends on
            ' ExcludeIsolate.
            If String.IsNullOrEmpty(l_DataFieldText) Then
                l_CriteriaExistsInDataField = False
            Else
                Select Case l_ExportFieldType
                    Case "TEXT"
                        Select Case l_ExportFieldName
                            Case Origin.Age
                                ' The stored age is converted with the same unit letters as the
                                ' criterion bounds and then checked inclusively. For example,
                                ' "18m" gives 1.5, which matches a range of 1 to 2.
                                Temp = Val(l_DataFieldText)
                                Select Case LCase(Right(l_DataFieldText, 1))
                                    Case "m"
                                        TempAgeValue = Temp / 12
                                    Case "d"
                                        TempAgeValue = Temp / 365
                                    Case "w"
                                        TempAgeValue = Temp / 52
                                    Case Else
                                        TempAgeValue = Temp
                                End Select
                                If (TempAgeValue >= TheAgeStartValue) AndAlso (TempAgeValue <= TheAgeEndValue) Then
                                    l_CriteriaExistsInDataField = True
                                Else
                                    l_CriteriaExistsInDataField = False
                                End If
                            Case Else
                                ' Without a wildcard, TextValues is a tab-delimited list, and the
                                ' value must equal one whole entry, ignoring case. For example,
                                ' "e. coli" matches vbTab & "SALMONELLA" & vbTab & "E. COLI" &
                                ' vbTab. The surrounding tabs stop partial matches.
                                If InStr(l_TempCriteria.TextValues, "*") = 0 Then
                                    If InStr(UCase(l_TempCriteria.TextValues), vbTab & UCase(l_DataFieldText) & vbTab) Then
                                        l_CriteriaExistsInDataField = True
                                    Else
                                        l_CriteriaExistsInDataField = False
                                    End If
                                Else
                                    ' Splitting a list that starts and ends with a tab leaves
                                    ' empty first and last sections, so J runs only over the inner
                                    ' entries.
                                    l_Section = Split(l_TempCriteria.TextValues, vbTab)
                                    l_CriteriaExistsInDataField = False
                                    For J = 1 To UBound(l_Section) - 1
                                        'Before we do a search, make sure we are not on a blank criteria field.
                                        If l_Section(J) <> "" Then
                                            ' This branch handles a section whose first * is
                                            ' neither first nor last, and also a section with no *
                                            ' at all. For a section with no *, Like with escaped
                                            ' text amounts to a case-insensitive exact comparison.
                                            If InStr(l_Section(J), "*") <> 1 AndAlso InStr(l_Section(J), "*") <> Len(l_Section(J)) Then
                                                'Case: St*tion
                                                If UCase(l_DataFieldText) Like LikePattern(UCase(l_Section(J))) Then
                                                    l_CriteriaExistsInDataField = True
                                                    Exit For
                                                End If
                                            Else 'Case: station* or *station
                                                StartOfString = False
                                                EndOfString = False
                                                If Left(l_Section(J), 1) = "*" Then
                                                    StartOfString = True
                                                End If
                                                If Right(l_Section(J), 1) = "*" Then
                                                    EndOfString = True
                                                End If

                                                If StartOfString = True Then
                                                    If EndOfString = True Then
                                                        ' Math.Max keeps the length from going negative for
                                                        ' "*", so both "*" and "**" give an empty substring.
                                                        ' InStr finds an empty string in any non-empty text,
                                                        ' so these sections match any value.
                                                        l_SubStr = Mid(l_Section(J), 2, Math.Max(Len(l_Section(J)) - 2, 0))
                                                        If InStr(UCase(l_DataFieldText), UCase(l_SubStr)) Then
                                                            l_CriteriaExistsInDataField = True
                                                            Exit For
                                                        End If
                                                    Else
                                                        l_SubStr = Mid(l_Section(J), 2)
                                                        ' "*tion" is a suffix test. If the suffix is longer
                                                        ' than the value, Right returns the whole value and
                                                        ' the comparison fails unless the two are equal.
                                                        If StringComparer.InvariantCultureIgnoreCase.Equals(
                                                            Right(l_DataFieldText, Len(l_SubStr)), l_SubStr) Then
                                                            l_CriteriaExistsInDataField = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Else
                                                    ' "sta*" is a prefix test using the same invariant,
                                                    ' case-insensitive comparison.
                                                    l_SubStr = Left(l_Section(J), Len(l_Section(J)) - 1)
                                                    If StringComparer.InvariantCultureIgnoreCase.Equals(
                                                        Left(l_DataFieldText, Len(l_SubStr)), l_SubStr) Then
                                                        l_CriteriaExistsInDataField = True
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next J
                                End If
                        End Select
                    Case "DATE"
                        ' Both date bounds are inclusive, and an unset date never falls in range.
                        If TheDataFields(l_TempCriteria.VariableFieldNumber).ImportField.CurrentCalnevioDate <> Nothing AndAlso TheDataFields(l_TempCriteria.VariableFieldNumber).ImportField.CurrentCalnevioDate >= l_TempCriteria.StartDate AndAlso TheDataFields(l_TempCriteria.VariableFieldNumber).ImportField.CurrentCalnevioDate <= l_TempCriteria.EndDate Then
                            l_CriteriaExistsInDataField = True
                        Else
                            l_CriteriaExistsInDataField = False
                        End If
                    Case Else
                        ' Other field types support only whole-entry list matching, with no
                        ' wildcards and no length truncation.
                        If InStr(UCase(l_TempCriteria.TextValues), vbTab & UCase(l_DataFieldText) & vbTab) Then
                            l_CriteriaExistsInDataField = True
                        Else
                            l_CriteriaExistsInDataField = False
                        End If
                End Select
            End If

            ' AND mode: a criterion fails when a matching value is marked for exclusion or a
            ' required value is missing, and the first failure ends the loop.
            If TheOrCriteria = False Then
                If l_CriteriaExistsInDataField Then
                    If l_TempCriteria.ExcludeIsolate Then
                        l_MeetsMySQLCriteriaVaries = False
                    End If
                Else
                    If Not l_TempCriteria.ExcludeIsolate Then
                        l_MeetsMySQLCriteriaVaries = False
                    End If
                End If
                If Not l_MeetsMySQLCriteriaVaries Then
                    l_CriteriaMeetCheckInvalid = True
                End If
            Else
                ' OR mode: the result is a match with ExcludeIsolate off, or no match with it on.
                ' The first success ends the loop; if none succeeds, the last criterion's False is
                ' returned.
                If l_CriteriaExistsInDataField Then
                    If l_TempCriteria.ExcludeIsolate Then
                        l_MeetsMySQLCriteriaVaries = False
                    Else
                        l_MeetsMySQLCriteriaVaries = True
                    End If
                Else
                    If Not l_TempCriteria.ExcludeIsolate Then
                        l_MeetsMySQLCriteriaVaries = False
                    Else
                        l_MeetsMySQLCriteriaVaries = True
                    End If
                End If
                If l_MeetsMySQLCriteriaVaries Then
                    l_CriteriaMeetCheckInvalid = True
                End If
            End If

            ' l_CriteriaMeetCheckInvalid means the outcome can no longer change, so the remaining
            ' criteria are skipped.
            If l_CriteriaMeetCheckInvalid Then
                Exit For
            End If
        Next

        '====================================
        IfMeetsTextAndDateCriteria = l_MeetsMySQLCriteriaVaries
    End Sub

    ''' <summary>
    ''' Builds a Like pattern in which only * is a wildcard; [, ? and # match themselves.
    ''' </summary>
    Private Function LikePattern(ByVal item As String) As String
        ' "[" is escaped first so the brackets added for ? and # are not escaped again. For
        ' example, "A?B#" becomes "A[?]B[#]".
        Return item.Replace("[", "[[]").Replace("?", "[?]").Replace("#", "[#]")
    End Function


End Module
End Namespace
