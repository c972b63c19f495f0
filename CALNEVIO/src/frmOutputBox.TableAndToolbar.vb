' Displays analysis results in a grid and a chart, and handles the toolbar actions that copy,
' print, save and close them. ResetDatabaseFieldsDisplay loads either the short or the full DAO
' recordset into a DataTable bound to dataGrid. It copies the matching field description arrays
' into the m_...Display arrays that printing uses, then calls AdjustColumnAppearance to translate
' headers and align cells. The show-hidden-columns check box re-runs that reset, while the copy
' and save actions branch on a control-array index: 0 for the table and 1 for the graph. The
' Resize handler lays out the toolbar, grid, chart and graph selection lists from the study number
' and the m_showTable and m_ShowGraph flags.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports DAO
Imports Microsoft.Office.Interop
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms
Imports System.Drawing
Imports System
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data
Imports System.Text
Imports System.Data.Odbc

Namespace CALNEVIO
Partial Friend Class frmOutputBox
    Inherits System.Windows.Forms.Form

#Region " Form Code "

    ''' <summary>
    ''' Field arrays are 1-based while grid columns are 0-based, so field i styles column i - 1.
    ''' Headers come from translating each field Description, and the field dictionary is used only
    ''' for Study 9 when print part 1 is active. If the grid holds fewer columns than the field
    ''' array's upper bound, the column lookup raises an error. The handler then reports it through
    ''' errMsg and leaves the remaining columns unstyled.
    ''' </summary>
    Private Sub AdjustColumnAppearance(ByRef TheRecordsetIndex As Integer, ByRef TheDatabaseFields As DataField(), ByRef TheDatabaseFieldsOtherInfo As DataFieldOtherInfo())
        On Error GoTo ErrHandler

        Dim i As Integer
        Dim j As Integer
        Dim c As Integer
        Dim T1 As String
        Dim T2 As String
        Dim pos As Integer
        Dim hp As Integer
        Dim he As Integer
        Dim mvf As Integer

        Dim currentColumn As DataGridViewColumn

        ' With no columns bound, nothing is styled and no error is raised.
        If dataGrid.Columns.Count() > 0 Then
            mvf = UBound(TheDatabaseFields)
            For i = 1 To mvf
                currentColumn = dataGrid.Columns(i - 1)

                'Set the column headers
                If g_Analysis.Study = 9 And m_PrintPart = 1 Then
                    currentColumn.HeaderText = ivFieldDictTranslate(TheDatabaseFields(i).Description)
                Else
                    currentColumn.HeaderText = ivDictTranslate(TheDatabaseFields(i).Description)
                End If

                If Not g_TwoByteSystem Then
                    hp = 1
                Else
                    Select Case Laboratory.CountryCode
                        Case "CHN" : hp = 2
                        Case Else : hp = 1
                    End Select
                End If
                j = Len(currentColumn.HeaderText) * hp

                Select Case TheDatabaseFields(i).dbType
                    Case FieldTypes.Date_ : he = 11
                    Case FieldTypes.Boolean_ : he = 8 * hp
                    Case FieldTypes.Antibiotic : he = 5
                    Case Else : he = TheDatabaseFields(i).dbLength * hp
                End Select

                If j > he Then he = j
                If he < 5 Then he = 5
                If Not g_TwoByteSystem Then
                    If he >= 18 Then he = 18
                Else
                    If he >= 36 Then he = 36
                End If

                ' These two columns copy the width of grid column 1, the second column, which
                ' ResetDatabaseFieldsDisplay freezes. The test is on the translated header text,
                ' so it matches only when translation leaves these English strings unchanged.
                If currentColumn.HeaderText = "Antibiotic class" Or currentColumn.HeaderText = "Antibiotic subclass" Then
                    currentColumn.Width = dataGrid.Columns(1).Width
                End If

                'Column header alignment
                T1 = currentColumn.HeaderText
                pos = InStr(T1, vbCr)
                If pos = 0 Then
                    T2 = T1
                    c = Len(T2)
                Else
                    If pos >= Len(T1) / 2# Then
                        T2 = Strings.Left(T1, pos - 1)
                    Else
                        T2 = Mid(T1, pos + 1)
                    End If
                    c = Len(T2)
                End If

                'NOTE: In the case of non-alpha character sets, an SBCS character in these cases might take two characters.
                Select Case TheDatabaseFieldsOtherInfo(i).DataAlignment
                    Case "CENTER"
                        currentColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case "LEFT"
                        currentColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case "RIGHT"
                        currentColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
                ' Headers are centred whatever cell alignment was chosen above. An alignment
                ' string other than CENTER, LEFT or RIGHT, including an empty one, leaves the
                ' column's existing cell alignment unchanged.
                currentColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                currentColumn = Nothing
            Next i
        End If

        Exit Sub

ErrHandler:
        Call errMsg(Err, "AdjustColumnAppearance", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' The clipboard is cleared before either branch, so when a copy fails the handler reports it
    ''' and the clipboard is left empty. Index 0 copies the grid as tab-separated text. Index 1
    ''' renders the chart into an in-memory BMP, wraps it in a Bitmap and places that on the
    ''' clipboard, disposing the Bitmap and the stream after SetImage returns. Any other index only
    ''' clears the clipboard.
    ''' </summary>
    Private Sub CopyResults(ByVal Index As Integer)
        On Error GoTo ErrHandler

        Dim bm As Bitmap

        My.Computer.Clipboard.Clear()

        Select Case Index
            Case 0 'Copy table values
                CopyDataGridToClipboard(dataGrid)
            Case 1 'Copy graph
                Using strm As System.IO.MemoryStream = New System.IO.MemoryStream
                    graphicalOutput.SaveImage(strm, ChartImageFormat.Bmp)
                    bm = New System.Drawing.Bitmap(strm)
                    Clipboard.SetImage(bm)
                    bm.Dispose()
                End Using
        End Select

        Exit Sub

ErrHandler:
        Call errMsg(Err, "CopyResults", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Builds tab-separated text with one header line and one line per grid row, walking only
    ''' visible columns in display order through GetFirstColumn and GetNextColumn. Each Do...Loop
    ''' While reads its first column before testing it, so the grid needs at least one visible
    ''' column. Otherwise the exception has no handler here and goes to the error handler in
    ''' CopyResults.
    ''' </summary>
    Private Sub CopyDataGridToClipboard(ByVal sourceData As DoubleBufferedDataGridView)
        Dim data As New StringBuilder()

        Dim drCells As DataGridViewColumn

        drCells = sourceData.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
        Do
            ' CrLf is replaced before a lone Cr, so a two-character break becomes one space and a
            ' multi-line header stays on the single header line.
            data.AppendFormat("{0}{1}", drCells.HeaderText.Replace(vbCrLf, " ").Replace(vbCr, " "), vbTab)
            drCells = sourceData.Columns.GetNextColumn(drCells, DataGridViewElementStates.Visible, DataGridViewElementStates.None)
        Loop While drCells IsNot Nothing

        ' get rid of last tab, and add a line break
        data = data.Remove(data.Length - 1, 1)
        data.AppendLine()

        ' add in each row of the table
        For Each drRows As DataGridViewRow In sourceData.Rows
            drCells = sourceData.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
            Do
                ' A null cell adds nothing, but the tab after it is still written, so later values
                ' stay in their own columns.
                If (drRows.Cells(drCells.Index).Value IsNot Nothing) Then
                    data.Append(drRows.Cells(drCells.Index).Value.ToString())
                End If
                ' don't forget the tab after each value
                data.Append(vbTab)
                drCells = sourceData.Columns.GetNextColumn(drCells, DataGridViewElementStates.Visible, DataGridViewElementStates.None)
            Loop While drCells IsNot Nothing

            ' get rid of the last tab, and add a line break
            data = data.Remove(data.Length - 1, 1)
            data.AppendLine()
        Next
        Dim dataObj As New DataObject(data.ToString())
        ' Passing True keeps the text on the clipboard after the application exits.
        Clipboard.SetDataObject(dataObj, True)
    End Sub

    ''' <summary>
    ''' Prints the heading, then hands the recordset and the display field arrays to
    ''' PrintOutputToPrinter, using the 8-point LINEPRINTER font in the language character set. For
    ''' Study 9 the heading is sent only with part 2. A False from OutputHeading stops the routine
    ''' before the table is printed. An empty recordset ends the routine after the heading has
    ''' already been sent, with a message only when m1_DisplayMessageBoxes is set.
    ''' </summary>
    Private Sub PrintOutputRoutine()
        ' The callers set the display fields from the full recordset before printing.
        Dim TheCurrentDB As DAO.Database = m1_dbAnalysisTempFile
        Dim TheCurrentRecordset As DAO.Recordset = m1_rstAnalysisTempFile

        Dim rptFont As FontInfo = New FontInfo

        On Error GoTo ErrHandler

        DefineFont(rptFont, "LINEPRINTER", _
                   8, g_LanguageCharacterSet, False, False, False)
        SetPrinterFont(g_PrinterAnalysisFont, rptFont)

        Dim DataPath As String = "ANALYSIS"

        'Print heading if not Study 9 or if Study 9 and print Part 2
        If Not (g_Analysis.Study = 9) Or m_PrintPart = 2 Then
            If Not OutputHeading(m_PrintPart, m_AnalysisOrganismText, _
                           m_PerctRes, m_PerctInt, m_PerctSusc, m_PerctUnk, m_PerctNonSusc, m_ProfileAbxHeadings, m_NumIsolates, _
                           m_GraphTot, m_RegressTot, m_Beta0, m_Beta1, m_RegressionR, DataPath) Then Exit Sub
        End If

        'This is when there are no isolates in the output table
        If TheCurrentRecordset.RecordCount = 0 Then
            'There isn't an easy way to resume this printing.
            If m1_DisplayMessageBoxes Then
                MsgBox(ivDictTranslate("There are no isolates to print."))
            End If
            Exit Sub
        End If

        PrintOutputToPrinter(TheCurrentDB, TheCurrentRecordset, _
                             m_DatabaseFieldsDisplay, m_DatabaseFieldsDisplayOtherInfo, m_ColumnHasDataDisplay, _
                             m_NumIsolates, m_PrintPart, m_SplitPrintoutVariable, m_CurrentRecordsetIndex, DataPath)

' Errors resume here after errMsg has reported them, and the routine leaves without printing
' anything further.
BypassPrinting:

        Exit Sub

ErrHandler:
        Call errMsg(Err, "PrintOutputRoutine", MODULE_NAME, False, False)
        Resume BypassPrinting
        Resume

    End Sub

    ''' <summary>
    ''' An argument of 0 shows the short recordset and field arrays; any other value shows the full
    ''' ones. The chosen recordset is converted to a new DataTable and bound to the grid. The field,
    ''' other-info and has-data arrays are then copied into the Display arrays that printing reads.
    ''' Those arrays are redimensioned without Preserve and filled from index 1, so element 0 keeps
    ''' its default value.
    ''' </summary>
    Private Sub ResetDatabaseFieldsDisplay(ByRef TheDisplayRecordset As Integer)

        m_Table = New DataTable

        Dim i As Integer
        Dim mvf As Integer

        If TheDisplayRecordset = 0 Then
            mvf = UBound(m_DatabaseFieldsShort)
            m_Table = ConvertDAORStoDataTable(m1_rstAnalysisTempFileShort)
        Else
            mvf = UBound(m_DatabaseFields)
            m_Table = ConvertDAORStoDataTable(m1_rstAnalysisTempFile)
        End If

        dataGrid.DataSource = m_Table

        ReDim m_DatabaseFieldsDisplay(mvf)
        ReDim m_DatabaseFieldsDisplayOtherInfo(mvf)
        ReDim m_ColumnHasDataDisplay(mvf)

        'Copy m_DatabaseFields and m_ColumnHasData arrays to the same ones to be displayed 
        For i = 1 To mvf
            If TheDisplayRecordset = 0 Then
                m_DatabaseFieldsDisplay(i) = m_DatabaseFieldsShort(i)
                m_DatabaseFieldsDisplayOtherInfo(i) = m_DatabaseFieldsShortOtherInfo(i)
                m_ColumnHasDataDisplay(i) = m_ColumnHasDataShort(i)
            Else
                m_DatabaseFieldsDisplay(i) = m_DatabaseFields(i)
                m_DatabaseFieldsDisplayOtherInfo(i) = m_DatabaseFieldsOtherInfo(i)
                m_ColumnHasDataDisplay(i) = m_ColumnHasData(i)
            End If
        Next i

        With dataGrid
            ' Position and width follow the Continue button and the primary screen width, not the
            ' form's client area.
            .Top = cmdContinue.Bottom + 30
            .Left = cmdCopy.Item(0).Left + 11
            'UPGRADE_WARNING: Screen property Screen.Width has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            .Width = Screen.PrimaryScreen.Bounds.Width - 30
            .Visible = True
            m_showTable = True
            .ReadOnly = True
            .AllowUserToDeleteRows = False
            ' Column 1, the second column, is frozen with a 3-pixel divider so it stays in view
            ' while scrolling right. This needs at least two bound columns.
            .Columns.Item(1).Frozen = True
            .Columns.Item(1).DividerWidth = 3
            ' Study 9 gets 86% of the primary screen height and other studies 40%; on a 1080-pixel
            ' screen that is CInt(928.8) = 929 or 432 pixels.
            If g_Analysis.Study = 9 Then
                'UPGRADE_WARNING: Screen property Screen.Height has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                .Height = CInt(Screen.PrimaryScreen.Bounds.Height * 0.86)
            Else
                'UPGRADE_WARNING: Screen property Screen.Height has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                .Height = CInt(Screen.PrimaryScreen.Bounds.Height * 0.4)
            End If
            ' The organism label fills the gap between the Continue button and the check box,
            ' which is kept 5 pixels from the form's right edge.
            lblOrganismName.Top = cmdContinue.Top + 1
            chkShowHiddenColumns.Top = cmdContinue.Top + 1
            chkShowHiddenColumns.Left = Me.Right - chkShowHiddenColumns.Width - 5
            lblOrganismName.Left = cmdContinue.Right
            lblOrganismName.Width = chkShowHiddenColumns.Left - cmdContinue.Right - 1
            .Top = cmdContinue.Bottom + 30
        End With

        resetControls()

        ' Studies 3 and 5 keep the grid's default headers and alignment. Other studies style the
        ' columns with the same field arrays whose recordset was just bound.
        If Not g_Analysis.Study = 3 And Not g_Analysis.Study = 5 Then
            Dim tmp As Integer
            If TheDisplayRecordset = 0 Then
                tmp = 0
                AdjustColumnAppearance(tmp, m_DatabaseFieldsShort, m_DatabaseFieldsShortOtherInfo)
            Else
                tmp = 1
                AdjustColumnAppearance(tmp, m_DatabaseFields, m_DatabaseFieldsOtherInfo)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Index 0 writes the current results table to a file chosen in frmSaveFileAs, and index 1
    ''' saves the chart image. In both branches the dialog is seeded by GetOutputFileName, shown
    ''' modally, then read back by RetrieveFormOptions. The save goes ahead only when the value
    ''' returned in cancelled is True. Errors restore the arrow cursor before errMsg reports them.
    ''' </summary>
    Private Sub SaveToFile(ByVal Index As Integer)

        Dim sortfld1 As String = String.Empty
        Dim sortfld2 As String = String.Empty
        Dim sortfld3 As String = String.Empty
        Dim sortfld4 As String = String.Empty
        Dim n_filename As String = String.Empty
        Dim n_path As String = String.Empty
        Dim n_type As String = String.Empty
        Dim n_format As String = String.Empty

        On Error GoTo ErrHandler

        Select Case Index
            Case 0
                'Sorting variables 
                Select Case g_Analysis.ClusterAlertsRowVariable1
                    Case Is > 0
                        sortfld3 = g_LabDataFields(g_Analysis.ClusterAlertsRowVariable1).dbName
                    Case -1
                        sortfld3 = "PROFILE"
                End Select
                Select Case g_Analysis.ClusterAlertsRowVariable2
                    Case Is > 0
                        sortfld2 = g_LabDataFields(g_Analysis.ClusterAlertsRowVariable2).dbName
                    Case -1
                        sortfld2 = "PROFILE"
                End Select
                Select Case g_Analysis.ClusterAlertsRowVariable3
                    Case Is > 0
                        sortfld4 = g_LabDataFields(g_Analysis.ClusterAlertsRowVariable3).dbName
                    Case -1
                        sortfld4 = "PROFILE"
                End Select
                Dim cancelled As Boolean = False
                Using saveFileDialog As New frmSaveFileAs()
                    saveFileDialog.GetOutputFileName(n_path, n_filename, "TABLE", n_format, String.Empty, String.Empty)
                    FormHelper.ShowModalChild(Me, saveFileDialog)
                    saveFileDialog.RetrieveFormOptions(n_path, n_filename, n_format, cancelled)
                End Using
                If cancelled Then
                    Me.Cursor = Cursors.WaitCursor
                    ' The full field arrays are passed rather than the Display ones, so the
                    ' hidden-columns check box does not change what is passed here.
                    ' ClusterAlertsColumnVariable is used directly as an index, without the checks
                    ' applied to the row variables, so it must be within the bounds of
                    ' g_LabDataFields.
                    SaveRecordsetToFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, m_CurrentResultsTable, n_path, n_filename, n_format, _
                                        m_DatabaseFields, _
                                        m_DatabaseFieldsOtherInfo, _
                                        m_ColumnHasData, _
                                        m_PrintPart, _
                                        m_AnalysisOrganismText, _
                                        m_PerctRes, m_PerctInt, m_PerctSusc, m_PerctUnk, m_PerctNonSusc, m_ProfileAbxHeadings, m_NumIsolates, _
                                        m_GraphTot, m_RegressTot, m_Beta0, m_Beta1, m_RegressionR, _
                                        True, sortfld3, sortfld2, sortfld4, _
                                        g_LabDataFields(g_Analysis.ClusterAlertsColumnVariable).dbName, _
                                        True, True, DateTime.MinValue)
                    Me.Cursor = Cursors.Arrow
                End If

            Case 1 'Save Graph
                Dim cancelled As Boolean = False
                Using fileSaveDialog As New frmSaveFileAs()
                    fileSaveDialog.GetOutputFileName(n_path, n_filename, "GRAPH", n_format, "", "")
                    FormHelper.ShowModalChild(Me, fileSaveDialog)
                    fileSaveDialog.RetrieveFormOptions(n_path, n_filename, n_format, cancelled)
                End Using
                If cancelled Then
                    ' Path and file name are joined without adding a separator, so the returned
                    ' path must already end with one. A format string that is not listed,
                    ' including an empty one, falls back to JPEG.
                    Select Case n_format
                        Case "BMP"
                            graphicalOutput.SaveImage(n_path + n_filename, ChartImageFormat.Bmp)
                        Case "JPG"
                            graphicalOutput.SaveImage(n_path + n_filename, ChartImageFormat.Jpeg)
                        Case "GIF"
                            graphicalOutput.SaveImage(n_path + n_filename, ChartImageFormat.Gif)
                        Case "PNG"
                            graphicalOutput.SaveImage(n_path + n_filename, ChartImageFormat.Png)
                        Case "EMF"
                            graphicalOutput.SaveImage(n_path + n_filename, ChartImageFormat.Emf)
                        Case Else
                            graphicalOutput.SaveImage(n_path + n_filename, ChartImageFormat.Jpeg)
                    End Select
                End If
        End Select

        Exit Sub

ErrHandler:
        Me.Cursor = Cursors.Arrow
        Call errMsg(Err, "SaveToFile", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Shows or hides the hidden columns in the grid.
    ''' </summary>
    Private Sub chkShowHiddenColumns_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowHiddenColumns.CheckStateChanged
        ' Errors here are caught with Try; the message and its source are shown, and the cursor is
        ' restored.
        Try
            Me.Cursor = Cursors.WaitCursor
            ' CheckState is stored as the recordset index. Unchecked (0) shows the short
            ' recordset, while Checked (1) and Indeterminate (2) both show the full one, because
            ' ResetDatabaseFieldsDisplay tests only for 0.
            m_CurrentRecordsetIndex = chkShowHiddenColumns.CheckState
            ResetDatabaseFieldsDisplay(m_CurrentRecordsetIndex)
            resetControls()
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub cmdContinue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdContinue.Click

        On Error GoTo ErrHandler

        ' The form is hidden and DoEvents lets the screen repaint. Only then are the grid hidden
        ' and m_showTable cleared; the Resize handler reads that flag to decide whether the grid
        ' is visible.
        Me.Visible = False
        Application.DoEvents()
        dataGrid.Visible = False
        m_showTable = False
        'UPGRADE_WARNING: DoEvents has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
        System.Windows.Forms.Application.DoEvents()
        Close()

        Exit Sub

ErrHandler:
        Call errMsg(Err, "cmdContinue_Click", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        ' GetIndex maps the clicked button in the cmdCopy control array to its index: 0 copies the
        ' table and 1 the graph.
        Dim index As Integer = cmdCopy.GetIndex(eventSender)

        CopyResults(index)

    End Sub

    ''' <summary>
    ''' Lays out the toolbar and the selection-criteria and profile legend lists, then, only while
    ''' the form is visible, the grid, chart and graph selection lists. Grid and chart sizes come
    ''' from the primary screen bounds rather than the client area, so they stay the same whatever
    ''' size the form is given.
    ''' </summary>
    Private Sub frmOutputBox_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim RowsColumnBox As Integer
        Dim KeepTitleLine As Boolean

        Dim i As Integer

        Dim PosBtnBottom As Single

        Dim LeftParam As Single
        Dim WidthParam As Single
        Dim HeightParam As Single

        Dim showProfiles As Boolean = False
        Dim ShowGraphOptions As Boolean

        ' Study 4 always has graph options; studies 3 and 5 have them only when a regression line
        ' is requested.
        Select Case g_Analysis.Study
            Case 4
                ShowGraphOptions = True
            Case 3, 5
                If g_AnalysisOptions.RegressionLine Then
                    ShowGraphOptions = True
                End If
        End Select

        ' Profiles are shown when either criteria array has an upper bound other than 0.
        If UBound(g_Criteria) <> 0 Or UBound(g_DrugCriteria) <> 0 Then
            showProfiles = True
        End If

        With Me.fraToolBar
            .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(Me.fraToolBar.Left))

            ' The toolbar reaches 10 twips below the criteria list when either list may be shown,
            ' otherwise 10 twips below the first print button. PosBtnBottom, its bottom edge, is
            ' derived from this height.
            If showProfiles Or ShowGraphOptions Then
                .Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstSelectionCriteria.Height) + VB6.PixelsToTwipsY(lstSelectionCriteria.Top) + 10)
            Else
                .Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdPrint.Item(0).Height) + VB6.PixelsToTwipsY(cmdPrint.Item(0).Top) + 10)
            End If
        End With
        PosBtnBottom = VB6.PixelsToTwipsY(Me.fraToolBar.Height) + VB6.PixelsToTwipsY(Me.fraToolBar.Top)

        ' RowsColumnBox encodes the two flags as 2 for graph options plus 1 for profiles. For
        ' example, graph options without profiles gives 2, and both together give 3.
        If ShowGraphOptions = True Then
            If showProfiles = True Then
                RowsColumnBox = 3
            Else
                RowsColumnBox = 2
            End If
        Else
            If showProfiles = True Then
                RowsColumnBox = 1
            Else
                RowsColumnBox = 0
            End If
        End If

        'This sets the width of the list boxes
        With lstSelectionCriteria
            Select Case RowsColumnBox
                Case 0 'With no profiles and no graph options, the list box is hidden 
                    .Visible = False

                Case 1 'With profiles and no graph options, the list box is wider, equal to the groupbox width 
                    .Visible = True
                    .Left = fraToolBar.Left
                    .Width = fraToolBar.Width

                Case 2  'With no profiles but graph options, the list box is hidden, but the profilelist is shown wide
                    .Visible = False
                    lstProfileAbxLegend.Left = fraToolBar.Left
                    lstProfileAbxLegend.Width = fraToolBar.Width
                    lstProfileAbxLegend.Visible = True

                Case 3 'With profiles and graph options, both lists share the groupbox width
                    .Visible = True
                    .Left = fraToolBar.Left
                    ' Integer division in twips halves the toolbar width for each list, and the
                    ' legend starts where the criteria list ends. For a width of 7501 twips, each
                    ' list gets 3750.
                    .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraToolBar.Width) \ 2)
                    lstProfileAbxLegend.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(.Left) + VB6.PixelsToTwipsX(.Width))
                    lstProfileAbxLegend.Width = .Width
                    lstProfileAbxLegend.Visible = True

            End Select
        End With

        'Set the limits for the Main form after resize occurs
        LeftParam = 0
        WidthParam = VB6.PixelsToTwipsX(Me.ClientRectangle.Width)
        HeightParam = VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - PosBtnBottom
        If HeightParam < 0 Then HeightParam = 0

        If Me.Visible Then

            'Resize Commands
            If m_showTable AndAlso m_ShowGraph Then KeepTitleLine = True

            'Table visibility (note: if m_showTable is false, control returns to Main Form)
            dataGrid.Visible = m_showTable
            ' When the graph is also shown, the grid takes 40% of the screen height to leave room
            ' for the chart 20 pixels below it. Shown alone, it takes 86%.
            If m_showTable Then
                With dataGrid
                    .Top = cmdContinue.Bottom + 25
                    .Left = cmdCopy.Item(0).Left + 11
                    If (.Width <> Screen.PrimaryScreen.Bounds.Width - 30) Then
                        .Width = Screen.PrimaryScreen.Bounds.Width - 30
                    End If
                    If Not KeepTitleLine Then
                        'UPGRADE_WARNING: Screen property Screen.Height has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                        .Height = CInt(Screen.PrimaryScreen.Bounds.Height * 0.86)
                    Else
                        'UPGRADE_WARNING: Screen property Screen.Height has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                        .Height = CInt(Screen.PrimaryScreen.Bounds.Height * 0.4)
                    End If
                End With
            End If

            'Graph visibility
            graphicalOutput.Visible = m_ShowGraph
            ' By default the chart takes 40% of the screen height and 55% of its width,
            ' left-aligned under the grid; on a 1920 by 1080 screen that is 1056 by 432 pixels.
            If m_ShowGraph = True Then
                With graphicalOutput
                    'UPGRADE_WARNING: Screen property Screen.Height has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    If .Height <> Screen.PrimaryScreen.Bounds.Height * 0.4 Then .Height = CInt(Screen.PrimaryScreen.Bounds.Height * 0.4)
                    'UPGRADE_WARNING: Screen property Screen.Width has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    If .Width <> Screen.PrimaryScreen.Bounds.Width * 0.55 Then .Width = CInt(Screen.PrimaryScreen.Bounds.Width * 0.55)
                    .Left = dataGrid.Left
                    .Top = dataGrid.Bottom + 20
                End With
                ' For studies 3 and 5 the grid is hidden, m_showTable is cleared and the chart
                ' takes the grid's place at 80% of both screen dimensions. Because the flag stays
                ' cleared, later resizes keep the grid hidden.
                Select Case g_Analysis.Study
                    Case 3, 5
                        If m_ShowGraph = True Then
                            'At the end of this section of code, the graph is selected and shown only if a show graph routine was called.
                            dataGrid.Visible = False
                            m_showTable = False
                            With graphicalOutput
                                'UPGRADE_WARNING: Screen property Screen.Height has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                                If .Height <> Screen.PrimaryScreen.Bounds.Height * 0.8 Then .Height = CInt(Screen.PrimaryScreen.Bounds.Height * 0.8)
                                'UPGRADE_WARNING: Screen property Screen.Width has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                                If .Width <> Screen.PrimaryScreen.Bounds.Width * 0.8 Then .Width = CInt(Screen.PrimaryScreen.Bounds.Width * 0.8)
                                .Left = cmdCopy.Item(0).Left + 11
                                .Top = cmdContinue.Bottom + 25
                                .Visible = m_ShowGraph
                                .BringToFront()
                            End With
                        End If
                    Case Else
                        ' The two graph selection lists end 10 pixels to the right of the grid
                        ' width, and each is 1/2.2 of the chart height, so a 432-pixel chart gives
                        ' lists of about 196 pixels. List 0 starts 20 pixels below the chart top,
                        ' with its label at the chart top. List 1's label sits 15 pixels below
                        ' list 0, with the list just under it.
                        For i = 0 To 1
                            With lstGraphSelection.Item(i)
                                .Visible = m_ShowGraph
                                .BringToFront()
                                .Height = graphicalOutput.Height / 2.2
                                'UPGRADE_WARNING: Screen property Screen.Width has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                                If .Width <> Screen.PrimaryScreen.Bounds.Width * 0.38 Then .Width = CInt(Screen.PrimaryScreen.Bounds.Width * 0.38)
                                .Left = dataGrid.Width - .Width + 10
                                If i = 0 Then
                                    .Top = graphicalOutput.Top + 20
                                    lblRowsColumn(i).Top = graphicalOutput.Top
                                Else
                                    lblRowsColumn(i).Top = lstGraphSelection(0).Bottom + 15
                                    .Top = lblRowsColumn(i).Bottom + 1
                                End If
                                lblRowsColumn.Item(i).Left = .Left
                                lblRowsColumn.Item(i).Width = .Width
                                lblRowsColumn.Item(i).BringToFront()
                                lblRowsColumn.Item(i).Visible = m_ShowGraph
                            End With
                        Next i
                        ' Label texts are set per study. Studies 7 and 8 set none, so their labels
                        ' keep whatever text they already had.
                        Select Case g_Analysis.Study
                            Case 1 'Analysis
                                lblRowsColumn.Item(0).Text = "RIS"
                                lblRowsColumn.Item(1).Text = ivDictTranslate("Test measurements")
                            Case 3, 5 'Tests of cumulative or summary information
                            Case 4 'Antibiotic profiles
                                lblRowsColumn.Item(0).Text = ivDictTranslate("Resistance profile")
                                lblRowsColumn.Item(1).Text = ivDictTranslate("Columns")
                            Case 6 'Resistance trend
                                lblRowsColumn.Item(0).Text = ivDictTranslate("Rows")
                                lblRowsColumn.Item(1).Text = ivDictTranslate("Antibiotics")
                            Case 7, 8 'Emerging Infection Surveillance Year1 and Year 2
                            Case 9, 10 'Emerging Infection Surveillance Year3 and Shigella surveillance
                                lblRowsColumn.Item(0).Text = ivDictTranslate("Rows")
                                lblRowsColumn.Item(1).Text = ivDictTranslate("Columns")
                        End Select
                End Select
            End If
        End If
        ' Runs after every layout pass, including when the form is hidden.
        resetControls()

    End Sub

#End Region

End Class
End Namespace
