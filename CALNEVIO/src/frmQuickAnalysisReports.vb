Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Namespace CALNEVIO
Friend Class frmQuickAnalysisReports
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Module name passed to errMsg by the error handlers, so reported errors name this form.
    ''' </summary>
    Const MODULE_NAME As String = "frmQuickAnalysis"

    ''' <summary>
    ''' Set from LoadForm's argument; "NEW" selects the new-report caption and any other value shows
    ''' the file name.
    ''' </summary>
    Private m_ReportFunction As String
    ''' <summary>
    ''' Target report file. FilePath is joined to FileName with no separator when writing, so it
    ''' needs to end with one.
    ''' </summary>
    Private m_QuickAnalysisReportFile As FileName

    ''' <summary>
    ''' Unsaved-changes flag. Each move and each name edit sets it; it is cleared after a completed
    ''' save and at the end of form load, and cmdExit checks it.
    ''' </summary>
    Private m_ReportFileChanges As Boolean
    Private m_ReportName As String
    ''' <summary>
    ''' Folder browsed by the left-hand list: the report's own path, or the current macro path when
    ''' that is empty.
    ''' </summary>
    Private m_CurrentReportComponentPath As String

    ''' <summary>
    ''' Backs lstReportComponents: entry I + 1 describes list item I, and slot 0 is never filled.
    ''' </summary>
    Private m_ReportComponent() As ReportComponent
    ''' <summary>
    ''' Backs lstReportComponentsSelected with the same I + 1 offset; its order is the order written
    ''' to the report file.
    ''' </summary>
    Private m_ReportComponentsSelected() As ReportComponent
    ''' <summary>
    ''' Passed with the selected components to ReadRunReport when editing; nothing else in this form
    ''' reads it.
    ''' </summary>
    Private m_ReportComponentsSelectedFound() As Boolean

    ''' <summary>
    ''' Prepares the form's state before it is shown. For "NEW" the report starts empty in the
    ''' current macro folder; for "EDIT" the name comes from GetReportName and the stored report is
    ''' read through ReadRunReport. The static Doing flag drops re-entrant calls, and the error path
    ''' still clears it by resuming at the exit label.
    ''' </summary>
    Public Sub LoadForm(ByRef TheReportFunction As String, ByVal TheReportFilePath As String, ByVal TheReportFileName As String)
        Static Doing As Boolean
        Dim ErrMsgReportName As String
        Dim DirEntry As String
        Dim DirEntryUC As String
        Dim DirEntryRootUC As String

        Dim ReportFieldSelected() As FileName = New FileName() {}
        Dim ReportCriteriaSelected() As Criteria = New Criteria() {}
        Dim AnalysisExportFiles As AnalysisExportFiles
        Dim CSVOriginalFileHeading As String
        Dim DelimitedFileHeadingsOutput As String
        Dim I As Integer
        Dim ErrMsgNameOnly As String
        Dim ErrMsgExt As String

        Dim PictureBox As New PictureBox
        Dim ButtonCancel As New Button
        Dim RetStringArray() As String

        If Doing Then
            Exit Sub
        End If
        Doing = True
        On Error GoTo LoadFormMainError

        ' Resize to a single slot 0 so the component lists start empty, in the 1-based layout the
        ' rest of the form relies on.
        ReDim ReportFieldSelected(0)
        m_ReportFunction = TheReportFunction
        ReDim m_ReportComponentsSelected(0)
        ReDim m_ReportComponentsSelectedFound(0)

        PictureBox = New PictureBox
        Select Case TheReportFunction
            Case "NEW"
                m_QuickAnalysisReportFile.FilePath = g_ApplicationMacroPathCurrent
                m_QuickAnalysisReportFile.FileName = String.Empty
                m_ReportName = String.Empty
            Case "EDIT"
                m_QuickAnalysisReportFile.FilePath = TheReportFilePath
                m_QuickAnalysisReportFile.FileName = TheReportFileName
                m_ReportName = GetReportName(m_QuickAnalysisReportFile.FilePath, m_QuickAnalysisReportFile.FileName)
                ' The throwaway picture box and cancel button only fill ReadRunReport's parameters
                ' here.
                ReadRunReport("OTHER", TheReportFilePath, TheReportFileName, m_ReportComponentsSelected, m_ReportComponentsSelectedFound, ReportFieldSelected, ReportCriteriaSelected, 0, AnalysisExportFiles, False, False, PictureBox, ButtonCancel, 0, -1)
        End Select

LoadFormMain1:
        m_CurrentReportComponentPath = TheReportFilePath

        ' A new report passes no path, so browsing falls back to the current macro folder.
        If m_CurrentReportComponentPath = String.Empty Then
            m_CurrentReportComponentPath = g_ApplicationMacroPathCurrent
        End If

LoadFormMainExit:
        Doing = False
        Exit Sub

' Report the error, then leave through the exit label so Doing is cleared for the next call.
LoadFormMainError:
        errMsg(Err, "LoadFormMain", MODULE_NAME, False, False)
        Resume LoadFormMainExit
        Resume
    End Sub

    ''' <summary>
    ''' Writes one "Report name=" line, then one line per selected component in list order. The file
    ''' is written only when both a report name and a file name are known; otherwise nothing is
    ''' saved and the changed flag stays set.
    ''' </summary>
    Private Sub SaveReportFile(ByRef IfNewFileName As Boolean)
        Static Doing As Boolean

        Dim I As Integer
        Dim ReportPath As String = String.Empty
        Dim ReportFileName As String = String.Empty
        Dim FileNumber As Integer

        If Doing Then
            Exit Sub
        End If
        Doing = True
        On Error GoTo SaveReportFileError

        ' A missing file name is built from the name box and saved in the report's current folder,
        ' e.g. "Weekly" becomes "Weekly.rpt".
        If IfNewFileName Or m_QuickAnalysisReportFile.FileName = String.Empty Then

            If m_QuickAnalysisReportFile.FileName = String.Empty Then
                ReportFileName = txtReportName.Text & ".rpt"
            End If

            ReportPath = m_QuickAnalysisReportFile.FilePath
            g_CommonDialogPath = m_QuickAnalysisReportFile.FilePath

            ' If the file already exists, ReplaceFile decides whether to overwrite; declining
            ' leaves without writing and without changing the stored file name.
            If FileExists(ReportPath, ReportFileName, False, True) Then
                If Not ReplaceFile(ReportPath, ReportFileName, True) Then
                    GoTo SaveReportFileExit
                End If
            End If
            m_QuickAnalysisReportFile.FilePath = ReportPath
            m_QuickAnalysisReportFile.FileName = ReportFileName
        End If

        m_ReportName = txtReportName.Text

        ' With a blank name box, fall back to the file name minus its four-character extension,
        ' e.g. "Weekly.rpt" gives "Weekly".
        If m_ReportName = String.Empty And Len(m_QuickAnalysisReportFile.FileName) > 4 Then
            m_ReportName = VB.Left(m_QuickAnalysisReportFile.FileName, Len(m_QuickAnalysisReportFile.FileName) - 4)
        End If

        If m_ReportName <> String.Empty And m_QuickAnalysisReportFile.FileName <> String.Empty Then

            ' FreeFile picks an unused file number, and Output mode replaces any existing content.
            FileNumber = FreeFile()
            FileOpen(FileNumber, m_QuickAnalysisReportFile.FilePath & m_QuickAnalysisReportFile.FileName, OpenMode.Output)
            PrintLine(FileNumber, "Report name=" & m_ReportName)

            ' Start at 1 because slot 0 is the unused placeholder.
            For I = 1 To UBound(m_ReportComponentsSelected)
                Select Case m_ReportComponentsSelected(I).ComponentType
                    Case "FILE"
                        ' Files in the current macro folder are stored by name alone (compared
                        ' case-insensitively), while others keep their full path. Component types
                        ' other than FILE and CALNEVIO write no line.
                        If UCase(m_ReportComponentsSelected(I).ComponentFilePath) <> UCase(g_ApplicationMacroPathCurrent) Then
                            PrintLine(FileNumber, m_ReportComponentsSelected(I).ComponentFilePath & m_ReportComponentsSelected(I).ComponentFileName)
                        Else
                            PrintLine(FileNumber, m_ReportComponentsSelected(I).ComponentFileName)
                        End If
                    Case "CALNEVIO"
                        ' Built-in components are written with a "CALNEVIO:" prefix instead of a
                        ' file name.
                        PrintLine(FileNumber, "CALNEVIO:" & m_ReportComponentsSelected(I).ComponentName)
                End Select
            Next

            FileClose(FileNumber)

            ' Also saves the application configuration once the report file is closed.
            SaveConfigurationFile()

            Me.Text = "Quick analysis report     " & m_QuickAnalysisReportFile.FileName

            fraReport.Text = m_QuickAnalysisReportFile.FileName

            ' Cleared only here, after a completed write, so a skipped or failed save still
            ' prompts on exit.
            m_ReportFileChanges = False
        End If

SaveReportFileExit:
        Doing = False
        Exit Sub

' Close the file number before reporting, so a failed write does not leave the file open.
SaveReportFileError:
        FileClose(FileNumber)
        errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)
        Resume SaveReportFileExit
        Resume
    End Sub

    ''' <summary>
    ''' Hands the current report path and file name back through the ByRef arguments, e.g. after the
    ''' form has saved a new report.
    ''' </summary>
    Public Sub RetrieveFormOptions(ByRef ReportFilePath As String, ByRef ReportFileName As String)
        ReportFilePath = m_QuickAnalysisReportFile.FilePath
        ReportFileName = m_QuickAnalysisReportFile.FileName
    End Sub

    ''' <summary>
    ''' Rebuilds the left-hand list and m_ReportComponent for the kind chosen in
    ''' cmbReportComponents, then selects TheSelectedReportIndex if that item exists. Index 0 lists
    ''' valid macros, 1 lists reports, and 2 lists the single built-in MDRO/CDAD component. Index 3
    ''' adds nothing and leaves the action buttons as they were.
    ''' </summary>
    Private Sub UpdateReportComponentsList(ByRef TheSelectedReportIndex As Integer)

        Dim I As Integer
        Dim DirEntry As String = String.Empty
        Dim DirEntryNameOnly As String = String.Empty
        Dim ValidMacro As Boolean
        Dim ValidReport As Boolean
        Dim ReportComponentDescription As String = String.Empty

        Dim PictureBox As New PictureBox
        Dim CancelButton As New Button
        Dim ReportFieldSelected() As FileName = New FileName() {}
        Dim ReportCriteriaSelected() As Criteria = New Criteria() {}
        Dim AnalysisExportFiles As AnalysisExportFiles

        On Error GoTo UpdateReportComponentsListError

        lblReportComponentPath.Text = m_CurrentReportComponentPath
        lstReportComponents.Items.Clear()
        ReDim m_ReportComponent(0)

        Select Case cmbReportComponents.SelectedIndex
            Case 0, 1
                With filReportComponentList
                    .Refresh()
                    .Path = m_CurrentReportComponentPath

                    Select Case cmbReportComponents.SelectedIndex
                        Case 0
                            .Pattern = "*.mcr"
                        Case 1
                            .Pattern = "*.rpt"
                        Case 2
                    End Select

                    For I = 0 To .Items.Count - 1
                        Select Case cmbReportComponents.SelectedIndex
                            Case 0
                                ' The return value decides whether the file is listed, and
                                ' DirEntry, passed in, is the text the list shows.
                                ValidMacro = ReadRunMacro("OTHER", m_CurrentReportComponentPath, .Items(I), True, DirEntryNameOnly, DirEntry, CancelButton, 0, False, False, ReportFieldSelected, ReportCriteriaSelected, 0, AnalysisExportFiles, ValidReport, -1)
                            Case 1
                                DirEntry = GetReportName(m_CurrentReportComponentPath, .Items(I))
                                ' A report is listed only if GetReportName finds a name and the
                                ' file is not the report being edited (compared
                                ' case-insensitively), so a report cannot be added to itself.
                                ValidMacro = DirEntry <> String.Empty And UCase(.Items(I)) <> UCase(m_QuickAnalysisReportFile.FileName)
                            Case 2

                        End Select
                        If ValidMacro Then

                            lstReportComponents.Items.Add((DirEntry))
                            ' Grow the parallel array in step with the list item just added.
                            ReDim Preserve m_ReportComponent(UBound(m_ReportComponent) + 1)
                            m_ReportComponent(UBound(m_ReportComponent)).ComponentType = "FILE"
                            m_ReportComponent(UBound(m_ReportComponent)).ComponentFilePath = m_CurrentReportComponentPath
                            m_ReportComponent(UBound(m_ReportComponent)).ComponentFileName = .Items(I)
                        End If
                    Next
                End With
                ' The action buttons follow whether any file was found.
                cmdAction(0).Enabled = lstReportComponents.Items.Count > 0
                cmdAction(1).Enabled = cmdAction(0).Enabled
                cmdAction(2).Enabled = cmdAction(0).Enabled

            Case 2
                ' The built-in kind shows exactly one entry, and only the first action button
                ' applies to it.
                ReportComponentDescription = "MDRO/CDAD"
                lstReportComponents.Items.Add((ReportComponentDescription))
                ReDim Preserve m_ReportComponent(UBound(m_ReportComponent) + 1)
                m_ReportComponent(UBound(m_ReportComponent)).ComponentType = "CALNEVIO"
                m_ReportComponent(UBound(m_ReportComponent)).ComponentName = ReportComponentDescription
                cmdAction(0).Enabled = True
                cmdAction(1).Enabled = False
                cmdAction(2).Enabled = False
            Case 3
        End Select

        With lstReportComponents
            ' Select only if the index exists; with an empty list, 0 <= -1 fails and nothing is
            ' selected.
            If TheSelectedReportIndex <= .Items.Count - 1 Then
                .SelectedIndex = TheSelectedReportIndex
                .SetSelected(.SelectedIndex, True)
            End If
        End With


UpdateReportComponentsListExit:
        Exit Sub

UpdateReportComponentsListError:
        errMsg(Err, "UpdateReportComponentsList", MODULE_NAME, False, False)
        Resume UpdateReportComponentsListExit
        Resume
    End Sub

    ''' <summary>
    ''' Fills lstReportComponentsSelected from m_ReportComponentsSelected, one item per entry from
    ''' slot 1. Macro files are checked with ReadRunMacro and report files with GetReportName. An
    ''' invalid .mcr or .rpt file is still listed, with its file name and a warning, so the list
    ''' keeps pairing with the array.
    ''' </summary>
    Private Sub UpdateReportComponentsSelectedList()
        Dim I As Integer
        Dim DirEntryNameOnly As String = String.Empty
        Dim DirEntry As String = String.Empty
        Dim PictureBox As New PictureBox
        Dim ButtonCancel As New Button
        Dim ReportFieldSelected() As FileName = New FileName() {}
        Dim ReportCriteriaSelected() As Criteria = New Criteria() {}
        Dim AnalysisExportFiles As AnalysisExportFiles
        Dim ValidMacro As Boolean
        Dim ValidReport As Boolean
        Dim MacroNameSelected As String
        Dim ReportComponentDescription As String = String.Empty

        On Error GoTo UpdateReportComponentsSelectedListError

        If m_ReportFunction = "NEW" Then
            fraReport.Text = ivDictTranslate("&New report")
        Else
            fraReport.Text = m_QuickAnalysisReportFile.FileName
        End If

        PictureBox = New PictureBox
        DirEntryNameOnly = String.Empty
        DirEntry = String.Empty

        For I = 1 To UBound(m_ReportComponentsSelected)
            With m_ReportComponentsSelected(I)
                Select Case .ComponentType
                    Case "FILE"

                        ' The file kind comes from the last four characters, upper-cased, so
                        ' ".rpt" and ".RPT" match alike.
                        Select Case UCase(VB.Right(.ComponentFileName, 4))
                            Case ".MCR"
                                DirEntry = String.Empty
                                ValidMacro = ReadRunMacro("OTHER", .ComponentFilePath, .ComponentFileName, True, DirEntryNameOnly, DirEntry, ButtonCancel, 0, False, False, ReportFieldSelected, ReportCriteriaSelected, 0, AnalysisExportFiles, ValidReport, -1)
                                If ValidMacro Then
                                    lstReportComponentsSelected.Items.Add((ivDictTranslate("Macro") & ": " & DirEntry))
                                Else
                                    lstReportComponentsSelected.Items.Add("(" & .ComponentFileName & ") - " & ivDictTranslate("This is not a valid macro file."))
                                End If
                            Case ".RPT"
                                DirEntryNameOnly = GetReportName(.ComponentFilePath, .ComponentFileName)
                                If DirEntryNameOnly <> String.Empty Then
                                    lstReportComponentsSelected.Items.Add((ivDictTranslate("Report") & ": " & DirEntryNameOnly))
                                Else
                                    lstReportComponentsSelected.Items.Add("(" & .ComponentFileName & ") - " & ivDictTranslate("This is not a valid report file."))
                                End If
                        End Select

                    Case "CALNEVIO"
                        Select Case .ComponentName
                            Case "MDRO/CDAD"
                                ' MDRO/CDAD is labelled under the CDC NHSN heading, matching the
                                ' combo entry that offers it.
                                ReportComponentDescription = "CDC NHSN"
                        End Select
                        lstReportComponentsSelected.Items.Add((ivDictTranslate(ReportComponentDescription) & ": " & .ComponentName))
                End Select
            End With
        Next

UpdateReportComponentsSelectedListExit:
        Exit Sub

UpdateReportComponentsSelectedListError:
        errMsg(Err, "UpdateReportComponentsSelectedList", MODULE_NAME, False, False)
        Resume UpdateReportComponentsSelectedListExit
    End Sub

    ''' <summary>
    ''' Retitles the components frame for the chosen kind and rebuilds the left list with its first
    ''' item selected.
    ''' </summary>
    Private Sub cmbReportComponents_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbReportComponents.SelectedIndexChanged

        Select Case cmbReportComponents.SelectedIndex
            Case 0
                fraComponents.Text = ivDictTranslate("Macros")
            Case 1
                fraComponents.Text = ivDictTranslate("Reports")
            Case 2
                fraComponents.Text = "CDC NHSN"
            Case 3
                fraComponents.Text = ivDictTranslate("Other")
        End Select
        UpdateReportComponentsList(0)

    End Sub

    ''' <summary>
    ''' Closes the form, first asking to save if there are unsaved changes. Yes saves, building a
    ''' file name from the report name if none exists yet; No discards; Cancel leaves the form open.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim YesNoCancel As Short

        If m_ReportFileChanges Then
            YesNoCancel = MsgBox("Do you want to save the changes?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel)

            Select Case YesNoCancel
                Case MsgBoxResult.Yes
                    Call SaveReportFile(False)
                    Me.Close()
                Case MsgBoxResult.No
                    Me.Close()
                Case MsgBoxResult.Cancel
            End Select
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Moves selected items in the right list down one place, keeping m_ReportComponentsSelected in
    ''' step.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveDown.Click
        Dim Temp As String
        Dim Last_Selected As Integer
        Dim first_selected As Integer
        Dim Save_first_selected As Integer
        Dim Crtemp As ReportComponent
        Dim ComponentIndex As Integer
        Dim I As Integer

        ' Scan from the bottom for the lowest unselected item; selected items below it are already
        ' at the end and stay put.
        Last_Selected = 0
        Save_first_selected = lstReportComponentsSelected.Items.Count - 1
        For I = lstReportComponentsSelected.Items.Count - 1 To 0 Step -1
            If lstReportComponentsSelected.GetSelected(I) = 0 Then
                Last_Selected = I
                Exit For
            End If
        Next I

        ' Work bottom-up so a block of adjacent selected items shifts as a unit. E.g. with items
        ' 0-3 and items 1 and 2 selected, the lowest unselected item is 3. Item 2 swaps with 3,
        ' then item 1 swaps with 2, leaving 2 and 3 selected.
        For I = lstReportComponentsSelected.Items.Count - 1 To 0 Step -1
            If lstReportComponentsSelected.GetSelected(I) AndAlso I < Last_Selected Then
                ' Remember the original index of the lowest moved item for the final selection.
                If first_selected = 0 Then
                    Save_first_selected = I
                    first_selected = 1
                End If
                ComponentIndex = I + 1
                Crtemp = m_ReportComponentsSelected(ComponentIndex)
                m_ReportComponentsSelected(ComponentIndex) = m_ReportComponentsSelected(ComponentIndex + 1)
                m_ReportComponentsSelected(ComponentIndex + 1) = Crtemp
                Temp = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(lstReportComponentsSelected, I)
                Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstReportComponentsSelected), I, Microsoft.VisualBasic.Compatibility.VB6.GetItemString((lstReportComponentsSelected), I + 1))
                Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstReportComponentsSelected), I + 1, Temp)
                lstReportComponentsSelected.SetSelected(I + 1, True)
                lstReportComponentsSelected.SetSelected(I, False)
            End If
        Next I

        ' Put the current index one below the lowest moved item's old position, or on the last
        ' item near the end. E.g. with 4 items and Save_first_selected 2, 2 < 2 fails and index 3
        ' is chosen. If nothing moved, Save_first_selected is still the last index.
        lstReportComponentsSelected.SelectedIndex = Save_first_selected
        If Save_first_selected < lstReportComponentsSelected.Items.Count - 2 Then
            lstReportComponentsSelected.SelectedIndex = Save_first_selected + 1
        Else
            lstReportComponentsSelected.SelectedIndex = lstReportComponentsSelected.Items.Count - 1
        End If
        m_ReportFileChanges = True
    End Sub

    ''' <summary>
    ''' Removes the selected items from the right list and m_ReportComponentsSelected, then
    ''' reselects near where the first removed item was.
    ''' </summary>
    Private Sub cmdMoveLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveLeft.Click
        Dim I As Integer
        Dim J As Integer
        Dim First_Selected As Integer
        First_Selected = -1
        For I = 0 To lstReportComponentsSelected.Items.Count - 1
            If lstReportComponentsSelected.GetSelected(I) Then
                First_Selected = I
                Exit For
            End If
        Next I

        ' Remove bottom-up so the indexes of items not yet visited stay valid. Array entries after
        ' slot I + 1 shift down one before the array shrinks.
        For I = lstReportComponentsSelected.Items.Count - 1 To 0 Step -1
            If lstReportComponentsSelected.GetSelected(I) Then
                J = I + 1
                For J = J To UBound(m_ReportComponentsSelected) - 1
                    m_ReportComponentsSelected(J) = m_ReportComponentsSelected(J + 1)
                Next
                ReDim Preserve m_ReportComponentsSelected(UBound(m_ReportComponentsSelected) - 1)
                lstReportComponentsSelected.Items.RemoveAt(I)
            End If
        Next I

        ' Reselect at the first removed position, or the last item if the list is now shorter than
        ' that. E.g. with 5 items, removing 3 and 4 leaves 3 items, so index 2 is selected.
        If lstReportComponentsSelected.Items.Count > 0 And First_Selected >= 0 Then
            If First_Selected + 1 <= lstReportComponentsSelected.Items.Count Then
                lstReportComponentsSelected.SetSelected(First_Selected, True)
            Else
                lstReportComponentsSelected.SetSelected(lstReportComponentsSelected.Items.Count - 1, True)
            End If
        End If

        m_ReportFileChanges = True
    End Sub

    ''' <summary>
    ''' Appends each selected left-hand item to the right list and copies its m_ReportComponent
    ''' entry (offset by one) onto the end of m_ReportComponentsSelected, then deselects it. Nothing
    ''' here stops the same component being added more than once.
    ''' </summary>
    Private Sub cmdMoveRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveRight.Click
        Dim I As Integer

        On Error GoTo cmdMoveRight_Error

        With lstReportComponents
            For I = 0 To .Items.Count - 1
                If .GetSelected(I) Then
                    lstReportComponentsSelected.Items.Add(Microsoft.VisualBasic.Compatibility.VB6.GetItemString(lstReportComponents, I))
                    ReDim Preserve m_ReportComponentsSelected(UBound(m_ReportComponentsSelected) + 1)
                    m_ReportComponentsSelected(UBound(m_ReportComponentsSelected)) = m_ReportComponent(I + 1)
                    .SetSelected(I, False)
                End If
            Next
        End With

        m_ReportFileChanges = True

cmdMoveRight_Exit:
        Exit Sub

cmdMoveRight_Error:
        errMsg(Err, "cmdMoveRight_Click", MODULE_NAME, False, False)
        Resume cmdMoveRight_Exit
        Resume
    End Sub

    ''' <summary>
    ''' Mirror of cmdMoveDown_Click: moves selected items up one place in both the right list and
    ''' m_ReportComponentsSelected.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUp.Click
        Dim temp As String
        Dim Last_Selected As Integer
        Dim first_selected As Integer
        Dim Save_first_selected As Integer
        Dim Crtemp As ReportComponent
        Dim ComponentIndex As Integer
        Dim I As Integer
        ' Find the topmost unselected item; selected items above it are already at the top. If
        ' every item is selected, Last_Selected stays at the last index and nothing moves.
        Last_Selected = lstReportComponentsSelected.Items.Count - 1
        For I = 0 To lstReportComponentsSelected.Items.Count - 1
            If lstReportComponentsSelected.GetSelected(I) = 0 Then
                Last_Selected = I
                Exit For
            End If
        Next I

        ' Go top-down so adjacent selected items move together. E.g. with items 2 and 3 selected
        ' and item 0 unselected, 2 swaps with 1, then 3 swaps with 2, leaving 1 and 2 selected.
        For I = 0 To lstReportComponentsSelected.Items.Count - 1
            If lstReportComponentsSelected.GetSelected(I) AndAlso I > Last_Selected Then
                If first_selected = 0 Then
                    Save_first_selected = I
                    first_selected = 1
                End If
                ComponentIndex = I + 1
                Crtemp = m_ReportComponentsSelected(ComponentIndex)
                m_ReportComponentsSelected(ComponentIndex) = m_ReportComponentsSelected(ComponentIndex - 1)
                m_ReportComponentsSelected(ComponentIndex - 1) = Crtemp
                temp = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(lstReportComponentsSelected, I)
                Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstReportComponentsSelected), I, Microsoft.VisualBasic.Compatibility.VB6.GetItemString((lstReportComponentsSelected), I - 1))
                Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstReportComponentsSelected), I - 1, temp)
                lstReportComponentsSelected.SetSelected(I - 1, True)
                lstReportComponentsSelected.SetSelected(I, False)
            End If
        Next I

        ' Put the current index on the topmost moved item's new position, or on the first item
        ' when nothing moved.
        If Save_first_selected >= 1 Then
            lstReportComponentsSelected.SelectedIndex = Save_first_selected - 1
        ElseIf lstReportComponentsSelected.Items.Count > 0 Then
            lstReportComponentsSelected.SelectedIndex = 0
        End If

        m_ReportFileChanges = True
    End Sub

    ''' <summary>
    ''' Runs after LoadForm has set the report state. It lists the selected components, shows the
    ''' report name, then fills the kind combo. Setting SelectedIndex to 0 raises
    ''' SelectedIndexChanged, which builds the macro list.
    ''' </summary>
    Private Sub frmQuickAnalysisReports_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        UpdateReportComponentsSelectedList()

        ' This assignment raises TextChanged, which enables the save buttons and marks the report
        ' changed.
        txtReportName.Text = m_ReportName

        lblReportComponentSelectedFilename.Text = String.Empty

        With cmbReportComponents
            .Items.Add((ivDictTranslate("Macros")))
            .Items.Add((ivDictTranslate("Reports")))
            .Items.Add(("CDC NHSN"))
            .Items.Add((ivDictTranslate("Other")))

            lblReportFilename.Text = String.Empty
            .SelectedIndex = 0

        End With

        ' Undo the changed flag raised while filling the controls, so opening a report without
        ' edits does not prompt on exit.
        m_ReportFileChanges = False
    End Sub

    ''' <summary>
    ''' Double-clicking a left-hand item adds the selection, as the move-right button does.
    ''' </summary>
    Private Sub lstReportComponents_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstReportComponents.DoubleClick
        cmdMoveRight_Click(cmdMoveRight, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Argument-free version that does the same as the handler above.
    ''' </summary>
    Private Sub lstReportComponents_DoubleClick()
        cmdMoveRight_Click(cmdMoveRight, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Shows the current item's file name through the I + 1 offset; with no current item the index
    ''' becomes 0 and reads the placeholder slot.
    ''' </summary>
    Private Sub lstReportComponentsSelected_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstReportComponentsSelected.SelectedIndexChanged
        lblReportComponentSelectedFilename.Text = ivDictTranslate("File name") & " = " & m_ReportComponentsSelected(lstReportComponentsSelected.SelectedIndex + 1).ComponentFileName
    End Sub

    ''' <summary>
    ''' Double-clicking a chosen item removes it, as the move-left button does.
    ''' </summary>
    Private Sub lstReportComponentsSelected_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstReportComponentsSelected.DoubleClick
        cmdMoveLeft_Click(cmdMoveLeft, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Both save buttons are enabled only while the trimmed name is non-empty, e.g. "  " disables
    ''' them. Any edit marks the report changed.
    ''' </summary>
    Private Sub txtReportName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtReportName.TextChanged
        Dim Index As Integer
        For Index = 0 To 1
            cmdSave(Index).Enabled = Trim(txtReportName.Text) <> ""
        Next
        m_ReportFileChanges = True
    End Sub
End Class
End Namespace
