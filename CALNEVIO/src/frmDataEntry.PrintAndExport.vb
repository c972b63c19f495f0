Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports System.Drawing.Printing
Imports System.IO

Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

#Region "Property Declarations"

    'Instrument/species-specific breakpoints
#End Region

    Private Sub PrintIsolates()

        Dim bCancel As Boolean
        Dim sSQL As String = String.Empty
        Dim rsTempQuery As DAO.Recordset = Nothing
        Dim qdsTempQuery As DAO.QueryDef = Nothing
        Dim Index As Integer
        Dim dbAccess As DAO.Database = Nothing
        Dim sOutputRecordset As String = String.Empty
        Dim dbNameListing() As String = {}
        Dim FieldNames() As String = {}
        Dim FieldLengths() As Integer = {}
        Dim sFieldTypes() As String = {}
        Dim sFieldNameToQuery As String = String.Empty
        Dim sCriteria As Object
        Dim iFieldNumber As Integer
        Dim lstDisplayFields As FontInfo = Nothing
        Dim dbNamesMatchingProduct() As String = {}
        Dim DataEntryFieldsMatchingProduct() As DataField = {}
        Dim DataEntryFieldsOtherInfo() As DataFieldOtherInfo = {}
        Dim dbNumbersMatchingProduct() As Integer = {}
        Dim CharWidths() As Boolean = {}
        Dim strDataEntryFieldFormatted() As String = {}

        Dim rptContent As New System.Text.StringBuilder() 'mytemp


        Try

            ' Arrays in this routine are 1-based, and slot 0 stays unused.
            ReDim dbNamesMatchingProduct(0)

            modDatabaseTools.PutDataFieldInfoInArrays(DataEntryFields, dbNameListing, FieldNames, _
                FieldLengths, sFieldTypes)

            With frmPrintRecords
                .p_DateOfDataEntryPosition = m_DataFileFieldNumber.DateDataEntry
                .p_SpecimenDatePosition = m_DataFileFieldNumber.SpecimenDate
                .p_IdentificationNumberPosition = m_DataFileFieldNumber.PatientNumber
                .p_SpecimenNumberPosition = m_DataFileFieldNumber.SpecimenNumber
                .p_FirstNamePosition = m_DataFileFieldNumber.FirstName
                .p_FullNamePosition = m_DataFileFieldNumber.FullName
                .p_LastNamePosition = m_DataFileFieldNumber.LastName
                .p_LocationPosition = m_DataFileFieldNumber.Location
                .p_DepartmentPosition = m_DataFileFieldNumber.Department
                .p_SpecimenType = m_DataFileFieldNumber.SpecimenType
                .p_SpecimenTypeNumber = m_DataFileFieldNumber.SpecimenTypeNumber
                .p_OrganismPosition = m_DataFileFieldNumber.Organism
            End With

            Using p_frmPrintRecords As New frmPrintRecords
                With p_frmPrintRecords
                    .LoadForm(bCancel, m_PrintFormatOption, m_PrintIsolatesOption, m_PrintFieldNumber, dbNameListing, _
                        FieldNames, FieldLengths, sFieldTypes, m_SelectiveAntibioticReporting)
                    FormHelper.ShowModalChild(Me, p_frmPrintRecords)
                    ' Options and bCancel are read back after the modal dialog closes and before
                    ' it is disposed by the Using block.
                    .RetrieveFormOptions(m_PrintFormatOption, m_PrintIsolatesOption, _
                        m_PrintFieldNumber, m_SelectiveAntibioticReporting, bCancel)
                End With
            End Using

            ' Repaints this form after the dialog closes, before the longer print work starts.
            Refresh()

            If bCancel Then
                Exit Sub
            End If

            ' Option 1 selects records from the data file by the field and criteria chosen in the
            ' dialog. rsTempQuery is opened only on this path.
            If m_PrintIsolatesOption = 1 Then

                'The print option selected involves producing a data entry line listing using a query
                'The following code places the current record in a temp
                'file and performs a Select Query on it according to the field and criteria
                'indicated on the Print Records screen

                modDatabaseTools.CreateAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, False)

                'Open the Access file
                modDatabaseTools.OpenAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, dbAccess, False)
                qdsTempQuery = dbAccess.CreateQueryDef("TempQuery")

                sFieldNameToQuery = DataEntryFields(m_PrintFieldNumber).dbName

                'FileInfoDataEntry.FilePath has to be converted to short file name convention
                'for DAO attached table functionality to work properly
                sSQL = "SELECT * FROM [" & modDatabaseTools.InsertPoundSign(modDatabaseTools.GetShortFileName(DataEntryFileInfo.FilePath, _
                    DataEntryFileInfo.ah)) & "] in " & Chr(34) & DataEntryFileInfo.FilePath & Chr(34) & " ""DBASE III;"""
                ' The FROM names the dBase file as a table, and IN points Jet at the folder in
                ' DataEntryFileInfo.FilePath with the dBASE III driver. The query then reads the
                ' data file directly instead of a copy.
                Select Case DataEntryFields(m_PrintFieldNumber).dbType
                    Case FieldTypes.Date_
                        ' Jet reads a date literal between # signs in month-day-year order
                        ' whatever the regional settings, so the dates are written that way. Day 3
                        ' of month 4 becomes #04-03-YYYY#. BETWEEN includes both end dates.
                        sSQL = sSQL & " WHERE [" & sFieldNameToQuery & "]  BETWEEN #" & VB6.Format(g_Criteria(1).StartDate, "MM-DD-YYYY") & "# AND #" & VB6.Format(g_Criteria(1).EndDate, "MM-DD-YYYY") & "#"
                    Case FieldTypes.Text
                        'Text fields - code allows for multiple values
                        Dim sFieldNameCriteria As String
                        sFieldNameCriteria = DataEntryFields(m_PrintFieldNumber).dbName
                        ' With no criteria entries no WHERE is added, and every record of the file
                        ' is selected.
                        If UBound(g_Criteria) > 0 Then
                            ' TextValues is expected to start and end with a tab, so the first and
                            ' last pieces of the split are empty and the loop skips them. For
                            ' example, tab A tab B tab splits into "", "A", "B", "", which gives
                            ' UBound 3 and uses indexes 1 to 2.
                            sCriteria = Split(g_Criteria(1).TextValues, vbTab)
                            sSQL = sSQL & " WHERE "
                            For Index = 1 To UBound(sCriteria) - 1
                                ' Embedded double quotes are doubled so that a value stays inside
                                ' its Jet string literal.
                                sSQL = sSQL & "[" & sFieldNameToQuery & "] = " & """" & Replace(CStr(sCriteria(Index)), """", """""") & """"
                                If Index < UBound(sCriteria) - 1 Then sSQL = sSQL & " OR "
                            Next Index
                        End If
                End Select

                ' The statement is stored in the QueryDef and opened below by the same name,
                ' "TempQuery". Both names must match.
                qdsTempQuery.SQL = sSQL

                'Using the SQL statement just created open
                rsTempQuery = dbAccess.OpenRecordset("TempQuery", DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' On a freshly opened DAO dynaset, RecordCount counts only the rows visited so
                ' far. It is still 0 only when the query returned no rows, so it works as an
                ' emptiness test here.
                If rsTempQuery.RecordCount = 0 Then
                    MsgBox(ivDictTranslate("There are no isolates to print."))
                    ' Exit Sub inside Try still runs the Finally block.
                    Exit Sub
                End If
            End If

            Select Case m_PrintFormatOption
                Case 0 'Clinical report format
                    'Open the Clinical Report Formats configuration file
                    m_DataEntryClinicalReportFormat = g_ClinicalReportFormat

                    With m_DataEntryClinicalReportFormat
                        ' The three lists are rebuilt with slot 0 unused, matching the 1-based
                        ' loops over them.
                        ReDim .DataFieldsClinical1(0)
                        ReDim .DataFieldsClinical2(0)
                        ReDim .DataFieldsResults(0)

                        'This code block replaces the m_ClinicalReportFormat field numbers for this specific file
                        For Index = 1 To UBound(g_ClinicalReportFormat.DataFieldsClinical1)
                            ' Global report formats hold indexes into g_LabDataFields. Each one is
                            ' turned into this file's DataEntryFields index by dbName. Fields this
                            ' file lacks, where the result is not above 0, are dropped, so a list
                            ' of 3 with one missing field ends up holding slots 1 to 2.
                            iFieldNumber = modConfigurationRoutines.GetFieldNumberFromFieldName(DataEntryFields, _
                                g_LabDataFields(g_ClinicalReportFormat.DataFieldsClinical1(Index)).dbName)
                            If iFieldNumber > 0 Then
                                ReDim Preserve .DataFieldsClinical1(UBound(.DataFieldsClinical1) + 1)
                                .DataFieldsClinical1(UBound(.DataFieldsClinical1)) = iFieldNumber
                            End If
                        Next Index

                        For Index = 1 To UBound(g_ClinicalReportFormat.DataFieldsClinical2)
                            iFieldNumber = modConfigurationRoutines.GetFieldNumberFromFieldName(DataEntryFields, _
                                g_LabDataFields(g_ClinicalReportFormat.DataFieldsClinical2(Index)).dbName)
                            If iFieldNumber > 0 Then
                                ReDim Preserve .DataFieldsClinical2(UBound(.DataFieldsClinical2) + 1)
                                .DataFieldsClinical2(UBound(.DataFieldsClinical2)) = iFieldNumber
                            End If
                        Next Index

                        For Index = 1 To UBound(g_ClinicalReportFormat.DataFieldsResults)
                            iFieldNumber = modConfigurationRoutines.GetFieldNumberFromFieldName(DataEntryFields, _
                                g_LabDataFields(g_ClinicalReportFormat.DataFieldsResults(Index)).dbName)
                            If iFieldNumber > 0 Then
                                ReDim Preserve .DataFieldsResults(UBound(.DataFieldsResults) + 1)
                                .DataFieldsResults(UBound(.DataFieldsResults)) = iFieldNumber
                            End If
                        Next Index
                    End With

                    'If needed Get the currently displayed data record in the frmEntry form. It is
                    'passed to the print module in rsTempQuery
                    If m_PrintIsolatesOption = 0 Then
                    Else
                        ReDim strDataEntryFieldFormatted(0)
                        'UPGRADE_WARNING: Couldn't resolve default property of object g_ExpertRulesAbxReporting. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'


                        With rsTempQuery
                            ' Each record of the query adds one clinical report to rptContent, and
                            ' rptContent is printed once at the end.
                            .MoveFirst()
                            While Not .EOF
                                modReports.PrintClinicalReport(m_DataEntryClinicalReportFormat, False, _
                                    rsTempQuery, DataEntryFields, m_DataEntryFieldsOtherInfo, m_DataEntryDrugs, _
                                    m_DataEntryCurrentDrugs, m_DataEntrySpeciesBreakpoints, _
                                    m_DataEntryAdditionalBreakpoints, strDataEntryFieldFormatted, _
                                    colDataEntryFields, 0, _
                                    g_ExpertRulesAlertCombinedDataEntry, g_ExpertRulesAbxReporting, g_ExpertRulesAbxInterpretation, _
                                    m_SelectiveAntibioticReporting, m_DataEntryDrugPanelsSelectiveCurrent, _
                                    m_CurrentPanelNumber, rptContent)
                                .MoveNext()
                            End While
                        End With
                    End If

                Case 1 'Printer listing
                    'Adjust the number of output recordsets
                    sOutputRecordset = modAnalysisRoutines.AdjustOutputRecordsetName("IsolateListing", 1, 1)
                    g_Analysis.Study = 9
                    g_Analysis.LineListingAndSummary = False 'Using repeated records to display multivalue lists
                    ReDim DataEntryFieldsMatchingProduct(0)
                    ReDim DataEntryFieldsOtherInfo(0)
                    ReDim dbNamesMatchingProduct(0)
                    ReDim dbNumbersMatchingProduct(0)

                    'Define the output data fields and create the output table if needed. Entry fields do not 
                    'contain the mandatory key fields
                    modReports.DefineOutputDataFields(sOutputRecordset, DataEntryFields, _
                        DataEntryFieldsMatchingProduct, DataEntryFieldsOtherInfo, _
                        dbNamesMatchingProduct, "", "", "", 0, True, dbNumbersMatchingProduct, 0)

                    ' One flag per output field, in the same 1-based layout as
                    ' DataEntryFieldsMatchingProduct.
                    ReDim CharWidths(UBound(DataEntryFieldsMatchingProduct))

                    DefineFont(lstDisplayFields, "LINEPRINTER", 8, g_LanguageCharacterSet, _
                        False, False, False)

                    SetPrinterFont(g_PrinterAnalysisFont, lstDisplayFields)

                    PrintOutputToPrinter(dbAccess, rsTempQuery, DataEntryFieldsMatchingProduct, DataEntryFieldsOtherInfo, _
                        CharWidths, rsTempQuery.RecordCount, 0, String.Empty, (0), "ENTRY")
            End Select

            ' Only the query path opened rsTempQuery.
            If m_PrintIsolatesOption = 1 Then
                rsTempQuery.Close()
            End If

            'mytemp
            rptContent.Append(Environment.NewLine)

            'mytemp
            If File.Exists(DataEntryFileInfo.FilePath & "~mytemp.txt") Then File.Delete(DataEntryFileInfo.FilePath & "~mytemp.txt")

            'mytemp
            Using sw As New StreamWriter(DataEntryFileInfo.FilePath & "~myrptTemp.txt")
                ' The report text is written to a file and read back through a StreamReader,
                ' because PrintHelper takes a reader.
                sw.Write(rptContent.ToString())
            End Using
            Using sr As New StreamReader(DataEntryFileInfo.FilePath & "~myrptTemp.txt")
                Using reportFont As New Font(g_PrinterReportFont.TheFontName.ToString(), 6)
                    Using pd As New PrintDocument()
                        Dim pageHelper = New PrintHelper(reportFont, sr)
                        ' pd.Print runs synchronously and raises PrintPage once per page until the
                        ' handler stops setting HasMorePages. The reader and font therefore have
                        ' to stay open around it, which is why the Using blocks are nested in this
                        ' order.
                        AddHandler pd.PrintPage, AddressOf pageHelper.Print_This_Page
                        pd.Print()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' The arrow cursor is restored before the message so the user is not left with a busy
            ' cursor.
            Cursor = System.Windows.Forms.Cursors.Arrow
            MessageBox.Show(ex.Message.ToString() & Environment.NewLine & "Source:  " & ex.Source.ToString())
            errMsg(Err, "cmdPrintIsolate", MODULE_NAME, False, False)

        Finally
            If qdsTempQuery IsNot Nothing Then qdsTempQuery.Close()
            If dbAccess IsNot Nothing Then dbAccess.Close()
            'mytemp
            If File.Exists(DataEntryFileInfo.FilePath & "~myrptTemp.txt") Then File.Delete(DataEntryFileInfo.FilePath & "~myrptTemp.txt")
        End Try

    End Sub

    ''' <summary>
    ''' Copies every record of the form's recordset into a new dBase III file named FilePath plus
    ''' the session copy name, then puts it in place of FilePath plus ah. It returns False on a
    ''' handled error. It also returns False, the Boolean default, when the copy cannot be created
    ''' or opened.
    ''' </summary>
    Private Function ExportAccessRecordsetToDbase() As Boolean

        On Error GoTo ErrHand

        Dim dbTempFile As DAO.Database = Nothing
        Dim rsTempFile As DAO.Recordset = Nothing
        Dim z As Integer
        Dim fld_Access() As DAO.Field
        Dim fld_Dbase() As DAO.Field

        If Not CreateDatabaseFile(DataEntryFileInfo.FilePath, g_TempFileDataEntryCopyDBFSession, _
            DataFileFormats.DBASEIII, DataEntryFields, False) Then
            Exit Function
        End If

        If Not OpenDatabaseFile(dbTempFile, rsTempFile, 1, DataEntryFileInfo.FilePath, g_TempFileDataEntryCopyDBFSession, _
            DataFileFormats.DBASEIII, False) Then
            Exit Function
        End If

        ReDim fld_Access(rsTempFile.Fields.Count - 1)
        ReDim fld_Dbase(rsTempFile.Fields.Count - 1)

        'Copy the data from the form's recordset to a temporary file
        With m_rstDataEntryFile
            ' With no records the copy stays empty, but it is still closed and goes through the
            ' file swap below.
            If .RecordCount < 1 Then
                GoTo Cleanup
            End If
            'The next block of code includes only the fields actually present in the COE
            'file and ignores any grouped fields created on the fly when the data entry form is
            'created.
            For z = 0 To .Fields.Count - 1

                fld_Access(z) = .Fields.Item(z)
                ' Columns are matched by name, not position. Every field of the form's recordset
                ' must exist in the dBase file, and the form's recordset may have no more fields
                ' than the dBase file has, or the error goes to ErrHand.
                fld_Dbase(z) = rsTempFile.Fields.Item(fld_Access(z).Name)

            Next z

            ' This walks the form's own recordset, so the form's current record ends up at EOF
            ' afterwards.
            .MoveFirst()

            Do Until .EOF
                rsTempFile.AddNew()
                For z = 0 To .Fields.Count - 1
                    fld_Dbase(z).Value = fld_Access(z).Value
                Next z
                rsTempFile.Update()
                .MoveNext()
            Loop

        End With

Cleanup:
        ' Both files are closed before the rename so the new file is not held open while it is
        ' moved.
        rsTempFile.Close()
        rsTempFile = Nothing
        dbTempFile.Close()
        dbTempFile = Nothing


        'Rename the temporary file and the corresponding CDX file

        If FileExists(DataEntryFileInfo.FilePath, DataEntryFileInfo.ah, False, False) Then
            If ReplaceFile(DataEntryFileInfo.FilePath, DataEntryFileInfo.ah, False) Then
                Rename(DataEntryFileInfo.FilePath & g_TempFileDataEntryCopyDBFSession, DataEntryFileInfo.FilePath & DataEntryFileInfo.ah)
            End If
        End If

        ' Returning here keeps the normal path from falling into the error handler.
        Return True

ErrHand:
        errMsg(Err, "ExportAccessRecordsetToDbase", MODULE_NAME, False, False)
        If rsTempFile IsNot Nothing Then rsTempFile.Close()
        If dbTempFile IsNot Nothing Then dbTempFile.Close()
        Return False
        Resume

    End Function

    ''' <summary>
    ''' Selects the dropdown item whose text equals the translated label for the one-letter code in
    ''' m_DataEntryOrigin. Comparing against ivDictTranslate output keeps this working when the list
    ''' is shown in another language. An unknown code looks for the Human label, and if nothing
    ''' matches, the first item is chosen. That fallback requires the list to hold at least one
    ''' item. GetOriginType then reads the value back from the selection.
    ''' </summary>
    Private Sub SetOriginType()
        'Set the Origin in cmdOriginType's dropdown
        Dim i As Integer
        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListCount. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        For i = 0 To cmdOriginType.Items.Count - 1
            'UPGRADE_WARNING: Couldn't resolve default property of object m_DataEntryOrigin. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Select Case m_DataEntryOrigin
                Case "h"
                    'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.List(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    If VB6.GetItemString(cmdOriginType, i) = ivDictTranslate("Human") Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        cmdOriginType.SelectedIndex = i
                        Exit For
                    End If
                Case "a"
                    'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.List(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    If VB6.GetItemString(cmdOriginType, i) = ivDictTranslate("Animal") Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        cmdOriginType.SelectedIndex = i
                        Exit For
                    End If
                Case "f"
                    'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.List(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    If VB6.GetItemString(cmdOriginType, i) = ivDictTranslate("Food") Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        cmdOriginType.SelectedIndex = i
                        Exit For
                    End If
                Case "d"
                    'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.List(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    If VB6.GetItemString(cmdOriginType, i) = ivDictTranslate("Animal feed") Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        cmdOriginType.SelectedIndex = i
                        Exit For
                    End If
                Case "p"
                    'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.List(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    If VB6.GetItemString(cmdOriginType, i) = ivDictTranslate("Plant") Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        cmdOriginType.SelectedIndex = i
                        Exit For
                    End If
                Case "e"
                    'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.List(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    If VB6.GetItemString(cmdOriginType, i) = ivDictTranslate("Environment") Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        cmdOriginType.SelectedIndex = i
                        Exit For
                    End If
                ' Any code other than those above looks for the Human label.
                Case Else
                    'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.List().GeItemString. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    If VB6.GetItemString(cmdOriginType, i) = ivDictTranslate("Human") Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        cmdOriginType.SelectedIndex = i
                        Exit For
                    End If
            End Select
        Next i
        'If none is selected because the current record is old
        'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If cmdOriginType.SelectedIndex = -1 Then
            'Set it to Human
            'UPGRADE_WARNING: Couldn't resolve default property of object frmDataEntry.cmdOriginType.ListIndex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            cmdOriginType.SelectedIndex = 0
        End If

        'Get the corresponding origin type from the field in the data entry form

        GetOriginType()

    End Sub

End Class
End Namespace
