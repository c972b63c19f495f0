' Lets the user build a report file as an ordered list of components: macro files, other report
' files, or the fixed "MDRO/CDAD" rates entry. LoadForm must run first to set the mode ("NEW" or
' "EDIT"), the folder and, when editing, the existing component list; the Load handler then fills
' both list boxes from that state. The left list is rebuilt from a folder scan into
' m_ReportComponent, and the right list mirrors m_ReportComponentsSelected. In both arrays, list
' row i is held in slot i + 1 and slot 0 is never used. The move buttons copy, remove and reorder
' entries and mark the report as changed. SaveReportFile writes a "Report name=" line followed by
' one line per component, and RetrieveFormOptions hands the resulting path and name back to the
' caller.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Friend Class CreateReport2
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Passed to errMsg with the routine name so that error reports identify where they came from.
	''' </summary>
	Const MODULE_NAME As String = "frmQuickAnalysis"
	
	''' <summary>
	''' Holds "NEW" or "EDIT" as given to LoadForm; UpdateReportComponentsSelectedList uses it to
	''' choose the frame caption.
	''' </summary>
	Private m_ReportFunction As String
	''' <summary>
	''' FilePath keeps its trailing backslash, because it is joined directly to Name when the file
	''' is opened and written.
	''' </summary>
	Private m_QuickAnalysisReportFile As FileName

    ''' <summary>
    ''' Set by every list edit and by typing in the name box; cleared at the end of Load and after a
    ''' save that actually writes the file. cmdExit_Click prompts only while it is True.
    ''' </summary>
    Private m_ReportFileChanges As Boolean 'was anything changed in the report file
    Private m_ReportName As String

    ''' <summary>
    ''' The folder currently scanned for available components. It starts as the report's folder and
    ''' changes through the folder browser, which appends a trailing backslash.
    ''' </summary>
    Private m_CurrentReportComponentPath As String
    ''' <summary>
    ''' Row i of lstReportComponents corresponds to slot i + 1, because UpdateReportComponentsList
    ''' resets the array to a single unused slot before appending.
    ''' </summary>
    Private m_ReportComponent() As ReportComponent  'holds a list of the macro components that will be available to the user to pick from
	Private m_ReportComponentsSelected() As ReportComponent 'holds the selected macro file components
    ''' <summary>
    ''' Sized together with m_ReportComponentsSelected and passed with it to ReadRunReport when an
    ''' existing report is opened.
    ''' </summary>
    Private m_ReportComponentsSelectedFound() As Boolean 'if the macro file was found on disk
	
	
	''' <summary>
	''' Prepares the form state before it is shown. TheReportFilePath is ByRef, so an empty path is
	''' replaced by the default macro path in the caller's variable as well. "NEW" starts with no
	''' file name and no components. "EDIT" reads the report's title and component list from disk.
	''' Any other function value leaves the file fields untouched. In every case the component
	''' browser starts in the report's folder.
	''' </summary>
	Public Sub LoadForm(ByRef TheReportFunction As String, ByRef TheReportFilePath As String, ByRef TheReportFileName As String)
		
		Static Loading As Boolean
		Dim FileNames(-1) As FileName
		Dim Criteria(-1) As Criteria
        Dim TheAnalysisModuleExportFiles As AnalysisExportFiles
        Dim PictureBox1 As New System.Windows.Forms.PictureBox
        Dim Help1 As New System.Windows.Forms.Button
        ' The static flag makes a re-entrant call return at once; both the normal exit and the
        ' error path clear it through LoadFormMain_Exit.
        If Loading Then
            Exit Sub
        End If
		Loading = True
		On Error GoTo LoadFormMain_Error
		
        ReDim FileNames(0)
		m_ReportFunction = TheReportFunction
		
        ' Both arrays restart with only the unused slot 0, so a new report has an upper bound of 0
        ' and every loop from 1 does nothing.
        ReDim m_ReportComponentsSelected(0)
		ReDim m_ReportComponentsSelectedFound(0)
        PictureBox1 = New System.Windows.Forms.PictureBox
		If String.IsNullOrEmpty(TheReportFilePath) Then
			TheReportFilePath = g_ApplicationMacroPathDefault
		End If
		
		Select Case TheReportFunction
			Case "NEW"
				m_QuickAnalysisReportFile.FilePath = TheReportFilePath
                m_QuickAnalysisReportFile.Name = String.Empty
                m_ReportName = String.Empty
			Case "EDIT"
				m_QuickAnalysisReportFile.FilePath = TheReportFilePath
                m_QuickAnalysisReportFile.Name = TheReportFileName
                m_ReportName = GetReportName(m_QuickAnalysisReportFile.FilePath, m_QuickAnalysisReportFile.Name)
                ' The local FileNames, Criteria, export-files, picture box and button exist only
                ' to fill ReadRunReport's parameters; nothing in this routine reads them
                ' afterwards.
                Call ReadRunReport("OTHER", TheReportFilePath, TheReportFileName, m_ReportComponentsSelected, m_ReportComponentsSelectedFound, FileNames, Criteria, 0, TheAnalysisModuleExportFiles, False, False, PictureBox1, Help1, 0, -1)
		End Select
		m_CurrentReportComponentPath = TheReportFilePath
		
LoadFormMain_Exit: 
        Loading = False
		Exit Sub
		
LoadFormMain_Error: 
		Call errMsg(Err, "LoadFormMain", MODULE_NAME, False, False)
		Resume LoadFormMain_Exit
		Resume 
	End Sub
	
	''' <summary>
	''' Writes the selected components to the report file. A file dialog appears only for Save As
	''' (IfNewFileName True) or when no file name exists yet; otherwise the current file is
	''' overwritten directly. m_ReportFileChanges is cleared only when the file is actually written,
	''' which is what cmdExit_Click checks to decide whether to close.
	''' </summary>
	Private Sub SaveReportFile(ByRef IfNewFileName As Boolean)
		
		' A re-entrant call returns at once. Every path, including a cancelled dialog or a refused
		' overwrite, leaves through SaveReportFile_Exit, which clears the flag.
		Static Saving As Boolean
        Dim hFile As Integer
        Dim ReportComponentCount As Integer
		Dim TheFilePath As String = String.Empty
		Dim TheFileName As String = String.Empty
        Dim TheMessage As String
		
        If Saving Then
            Exit Sub
        End If
		Saving = True
		On Error GoTo SaveReportFile_Error
		
        'if new, get report file's name and path  
        If IfNewFileName Or m_QuickAnalysisReportFile.Name = String.Empty Then
            Using SaveFileDialog1 As New SaveFileDialog
                If m_QuickAnalysisReportFile.Name = String.Empty Then
                    'set a default name
                    TheFileName = txtReportName.Text & ".rpt"
                End If
                'suggest user defined path first
                TheFilePath = m_QuickAnalysisReportFile.FilePath
                ' The dialog itself opens in the component folder; the report's own folder is only
                ' published through g_CommonDialogPath.
                g_CommonDialogPath = m_QuickAnalysisReportFile.FilePath
                If m_QuickAnalysisReportFile.Name <> String.Empty Then TheFileName = m_QuickAnalysisReportFile.Name
                With SaveFileDialog1
                    .InitialDirectory = m_CurrentReportComponentPath
                    .Filter = "rpt files (*.rpt)|*.rpt|All files (*.*)|*.*"
                    .FilterIndex = 1
                    .Title = "Save"
                    .FileName = TheFileName
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        Dim FileNameFromFullDialog As String = .FileName
                        'save the new file path and name
                        TheFilePath = FileNameFromFullDialog.Substring(0, FileNameFromFullDialog.LastIndexOf("\") + 1)
                        TheFileName = FileNameFromFullDialog.Substring(FileNameFromFullDialog.LastIndexOf("\") + 1, FileNameFromFullDialog.Length - (FileNameFromFullDialog.LastIndexOf("\") + 1))
                        'see if the file exists
                        If FileExists(TheFilePath, TheFileName, False, True) Then
                            ' If the user declines to replace an existing file, the routine leaves
                            ' before the stored path and name change, so nothing is written.
                            If Not ReplaceFile(TheFilePath, TheFileName, True) Then 'user selected not to overwrite the file
                                GoTo SaveReportFile_Exit
                            End If
                        End If
                        m_QuickAnalysisReportFile.FilePath = TheFilePath
                        m_QuickAnalysisReportFile.Name = TheFileName
                    Else
                        GoTo SaveReportFile_Exit
                    End If
                End With
            End Using
        End If

        'get the report name
        m_ReportName = txtReportName.Text
        ' Falls back to the file name without its four-character extension: "daily.rpt" (9
        ' characters) gives "daily". TheFileName is set only on the dialog branch, so a plain Save
        ' of an existing file never uses this fallback.
        If m_ReportName = String.Empty And Len(TheFileName) > 4 Then
            'get the report file's name
            m_ReportName = VB.Left(TheFileName, Len(TheFileName) - 4)
        End If

        'replace the report file with the new components' file name
        If m_ReportName <> String.Empty And m_QuickAnalysisReportFile.Name <> String.Empty Then
            ' OpenMode.Output creates the file or truncates it. The first line is the title as
            ' "Report name=<name>", and each following line is one component, in list order.
            hFile = FreeFile()
            FileOpen(hFile, m_QuickAnalysisReportFile.FilePath & m_QuickAnalysisReportFile.Name, OpenMode.Output)
            PrintLine(hFile, "Report name" & "=" & m_ReportName)
            'write the report components
            For ReportComponentCount = 1 To UBound(m_ReportComponentsSelected)
                Select Case m_ReportComponentsSelected(ReportComponentCount).ComponentType
                    Case Is = "FILE" 'component is a file (first time only)
                        'write the full path if the file name paths are different
                        If UCase(m_ReportComponentsSelected(ReportComponentCount).ComponentFilePath) <> UCase(g_ApplicationMacroPathCurrent) Then
                            PrintLine(hFile, m_ReportComponentsSelected(ReportComponentCount).ComponentFilePath & m_ReportComponentsSelected(ReportComponentCount).ComponentFileName)
                        Else 'write just the file name
                            PrintLine(hFile, m_ReportComponentsSelected(ReportComponentCount).ComponentFileName)
                        End If
                    ' The rates component is written as "CALNEVIO:" followed by its name.
                    ' Component types other than FILE and CALNEVIO are not written.
                    Case Is = "CALNEVIO"
                        PrintLine(hFile, "CALNEVIO:" & m_ReportComponentsSelected(ReportComponentCount).ComponentName)
                End Select
            Next ReportComponentCount
            ' The file is closed before SaveConfigurationFile runs and before the captions switch
            ' to the saved file name.
            FileClose(hFile)
            'save the changes
            SaveConfigurationFile()
            'update the window's caption
            Me.Text = "Quick analysis report" & "     " & m_QuickAnalysisReportFile.Name
            fraReport.Text = m_QuickAnalysisReportFile.Name
            m_ReportFileChanges = False
        End If
	
SaveReportFile_Exit: 
		Saving = False
		Exit Sub
		
' Closes the report file handle so that a failed write does not leave the file open, then reports
' the error and exits through the label that clears the Saving flag.
SaveReportFile_Error: 
        TheMessage = Err.Description
		FileClose(hFile)
		Call errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)
		Resume SaveReportFile_Exit
		Resume 
	End Sub
	
	''' <summary>
	''' Rebuilds the list of available components for the category chosen in cmbReportComponents,
	''' then selects row TheSelectedReportIndex if that row exists. Macro and report entries come
	''' from scanning m_CurrentReportComponentPath. Only entries that pass validation get both a
	''' list row and an array slot, which keeps row i paired with slot i + 1.
	''' </summary>
	Private Sub UpdateReportComponentsList(ByRef TheSelectedReportIndex As Integer)
        Dim ValidComponent As Boolean
        Dim TheMacroFlag As Boolean
        Dim MacroCount As Integer
        Dim TheComponentName As String = String.Empty
        Dim TheToolTipText As String = String.Empty
        Dim PictureBox1 As New System.Windows.Forms.PictureBox
        Dim Help1 As New System.Windows.Forms.Button
        Dim FileNames(-1) As FileName
        Dim Criteria(-1) As Criteria
        Dim TheAnalysisModuleExportFiles As AnalysisExportFiles
        Dim TheFileName As String = String.Empty

        On Error GoTo UpdateReportComponentsList_Error

        lblReportComponentPath.Text = m_CurrentReportComponentPath

        lstReportComponents.Items.Clear()

        'Note that the m_ReportComponent(0) array element is not used ever
        ReDim m_ReportComponent(0)

        ' Index 0 means macros (*.mcr), 1 means reports (*.rpt), 2 means the single rates entry,
        ' and 3 adds nothing to the list.
        Select Case cmbReportComponents.SelectedIndex
            Case 0, 1 'macros or reports
                '---------------------
                'go through all the files in the folder and add the macro or report to the list
                '----------------------
                With filReportComponentList
                    .Refresh()
                    ' Setting Path and Pattern on the file list control decides which file names
                    ' appear in .Items for the loop below.
                    .Path = m_CurrentReportComponentPath
                    Select Case cmbReportComponents.SelectedIndex
                        Case 0 'macros
                            .Pattern = "*.mcr"
                        Case 1 'reports
                            .Pattern = "*.rpt"
                        Case 2 'rates' module
                    End Select
                    For MacroCount = 0 To .Items.Count - 1
                        Select Case cmbReportComponents.SelectedIndex
                            Case 0 'macros
                                ' The text added to the list is TheComponentName as it stands
                                ' after ReadRunMacro; the Boolean result decides whether the file
                                ' is offered at all.
                                ValidComponent = ReadRunMacro("OTHER", m_CurrentReportComponentPath, .Items(MacroCount), True, TheToolTipText, TheComponentName, Help1, 0, False, False, FileNames, Criteria, 0, TheAnalysisModuleExportFiles, TheMacroFlag, -1)
                            Case 1 'reports
                                TheComponentName = GetReportName(m_CurrentReportComponentPath, .Items(MacroCount))
                                ' A report is offered only if it has a readable title and is not
                                ' the report being edited. While editing "Weekly.rpt", a file
                                ' named "WEEKLY.RPT" in the same scan is skipped, because the
                                ' comparison ignores case.
                                ValidComponent = TheComponentName <> String.Empty And UCase(.Items(MacroCount)) <> UCase(m_QuickAnalysisReportFile.Name)
                            Case 2 'not used now
                        End Select
                        If ValidComponent Then
                            'add macro/report to the list of available macros
                            lstReportComponents.Items.Add(TheComponentName)
                            'add the macro or report to the component array (both selected and unselected) so the module or report may read it when selected
                            ReDim Preserve m_ReportComponent(UBound(m_ReportComponent) + 1)
                            m_ReportComponent(UBound(m_ReportComponent)).ComponentType = "FILE"
                            m_ReportComponent(UBound(m_ReportComponent)).ComponentFilePath = m_CurrentReportComponentPath
                            m_ReportComponent(UBound(m_ReportComponent)).ComponentFileName = .Items(MacroCount)
                        End If
                    Next MacroCount
                End With
                ' Edit, Delete and Copy are available only when at least one file was listed,
                ' since each of them acts on the selected row.
                cmdEdit.Enabled = lstReportComponents.Items.Count > 0
                cmdDelete.Enabled = cmdEdit.Enabled
                cmdCopy.Enabled = cmdEdit.Enabled
            ' The rates entry has no file, so only its ComponentType and ComponentName are set.
            ' Delete and Copy are disabled for it.
            Case 2 'Rates module components
                'Add to the list
                TheFileName = "MDRO/CDAD"
                lstReportComponents.Items.Add(TheFileName)
                'add to the component array 
                ReDim Preserve m_ReportComponent(UBound(m_ReportComponent) + 1)
                m_ReportComponent(UBound(m_ReportComponent)).ComponentType = "CALNEVIO"
                m_ReportComponent(UBound(m_ReportComponent)).ComponentName = TheFileName
                cmdEdit.Enabled = True
                cmdDelete.Enabled = False
                cmdCopy.Enabled = False
            Case 3 'Others are pre-ordained programmatically
        End Select

        With lstReportComponents
            ' An out-of-range index selects nothing. After the last remaining file is deleted, for
            ' example, ModifyFile passes -1.
            If TheSelectedReportIndex >= 0 And TheSelectedReportIndex <= .Items.Count - 1 Then
                .SelectedIndex = TheSelectedReportIndex
                .SetSelected(.SelectedIndex, True)
            End If
        End With

        Exit Sub

UpdateReportComponentsList_Error:
        Call errMsg(Err, "UpdateReportComponentsList", MODULE_NAME, False, False)
        Exit Sub
        Resume
	End Sub
	

	''' <summary>
	''' Fills the selected-components list from m_ReportComponentsSelected, starting at slot 1. It
	''' is called once from the Load handler. Macro files are checked with ReadRunMacro and report
	''' files by reading their title; an invalid file still gets a row, showing the file name and an
	''' error text, so rows stay aligned with slots.
	''' </summary>
	Private Sub UpdateReportComponentsSelectedList()
		
        Dim TheMacroFlag As Boolean
        Dim ReportCount As Integer
        Dim TheComponentName As String = String.Empty
        Dim TheToolTipText As String = String.Empty
        Dim PictureBox1 As New System.Windows.Forms.PictureBox
        Dim Help1 As New System.Windows.Forms.Button
        Dim FileNames(-1) As FileName
        Dim Criteria(-1) As Criteria
        Dim TheAnalysisModuleExportFiles As AnalysisExportFiles
        Dim VariableText As String = String.Empty
			
		On Error GoTo UpdateReportComponentsSelectedList_Error
		
		If m_ReportFunction = "NEW" Then
			fraReport.Text = ivDictTranslate("&New report")
		Else
			fraReport.Text = m_QuickAnalysisReportFile.Name
		End If
        PictureBox1 = New System.Windows.Forms.PictureBox
		TheToolTipText = String.Empty
        TheComponentName = String.Empty
		For ReportCount = 1 To UBound(m_ReportComponentsSelected)
			Select Case m_ReportComponentsSelected(ReportCount).ComponentType
				Case "FILE"
					' The type is decided by the last four characters, compared without regard to
					' case. A FILE component with any other extension adds no row.
					Select Case UCase(VB.Right(m_ReportComponentsSelected(ReportCount).ComponentFileName, 4))
						Case ".MCR"
							TheComponentName = String.Empty
                            If ReadRunMacro("OTHER", m_ReportComponentsSelected(ReportCount).ComponentFilePath, m_ReportComponentsSelected(ReportCount).ComponentFileName, True, TheToolTipText, TheComponentName, Help1, 0, False, False, FileNames, Criteria, 0, TheAnalysisModuleExportFiles, TheMacroFlag, -1) Then
                                Me.lstReportComponentsSelected.Items.Add(ivDictTranslate("Macro") & ": " & TheComponentName)
                            Else
                                Me.lstReportComponentsSelected.Items.Add("(" & m_ReportComponentsSelected(ReportCount).ComponentFileName & ") - " & ivDictTranslate("This is not a valid macro file."))
                            End If
                        Case ".RPT"
                            TheToolTipText = GetReportName(m_ReportComponentsSelected(ReportCount).ComponentFilePath, m_ReportComponentsSelected(ReportCount).ComponentFileName)
                            If TheToolTipText <> String.Empty Then
                                Me.lstReportComponentsSelected.Items.Add(ivDictTranslate("Report") & ": " & TheToolTipText)
                            Else
                                Me.lstReportComponentsSelected.Items.Add("(" & m_ReportComponentsSelected(ReportCount).ComponentFileName & ") - " & ivDictTranslate("This is not a valid report file."))
                            End If
                    End Select
				' The label "CDC NHSN" is used for the "MDRO/CDAD" entry; any other name keeps the
				' current VariableText.
				Case "CALNEVIO" 'there can only be one calnevio component
					Select Case m_ReportComponentsSelected(ReportCount).ComponentName
						Case "MDRO/CDAD"
							VariableText = "CDC NHSN"
					End Select
					Me.lstReportComponentsSelected.Items.Add(ivDictTranslate(VariableText) & ": " & m_ReportComponentsSelected(ReportCount).ComponentName)
			End Select
		Next ReportCount

        Exit Sub

UpdateReportComponentsSelectedList_Error: 
		Call errMsg(Err, "UpdateReportComponentsSelectedList", MODULE_NAME, False, False)
		
	End Sub
	
	''' <summary>
	''' Updates the frame caption for the chosen category, then rebuilds the available list with its
	''' first row selected.
	''' </summary>
	Private Sub cmbReportComponents_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbReportComponents.SelectedIndexChanged
		
        Select Case cmbReportComponents.SelectedIndex
            Case 0 '"Macro
                fraComponents.Text = ivDictTranslate("Macros")
            Case 1 '"Report
                fraComponents.Text = ivDictTranslate("Reports")
            Case 2
                fraComponents.Text = "CDC NHSN"
            Case 3
                fraComponents.Text = ivDictTranslate("Other")
        End Select

        Call UpdateReportComponentsList(0)
	End Sub
	
	''' <summary>
	''' Carries out the component-file actions for the selected row of the available list, using
	''' slot row + 1 of m_ReportComponent. Index 0 opens the file in a text viewer, 1 deletes it
	''' after confirmation, 2 opens the save-as dialog for a copy, and 3 picks another folder to
	''' scan. Each action except viewing rebuilds the list afterwards.
	''' </summary>
	Private Sub ModifyFile(ByVal Index As Integer)
		
		Dim ReportComponent As Integer
        Dim SelectedFile As Integer
        Dim MsgBoxResult As MsgBoxResult
		
		On Error GoTo cmdAction_Click_Error
		
		ReportComponent = lstReportComponents.SelectedIndex
		
        Select Case Index
            Case 0 'edit
                Using ViewTextFile As New frmViewTextFile
                    ViewTextFile.p_TextFilePath = m_ReportComponent(ReportComponent + 1).ComponentFilePath
                    ViewTextFile.p_TextFileName = m_ReportComponent(ReportComponent + 1).ComponentFileName
                    FormHelper.ShowModalChild(Me, ViewTextFile)
                End Using
            Case 1 'delete
                MsgBoxResult = MsgBox(lstReportComponents.Text & vbCr & vbCr & ivDictTranslate("Do you want to delete this macro?"), MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2)
                Select Case MsgBoxResult
                    Case MsgBoxResult.Ok
                        'remove the file
                        Kill(m_ReportComponent(ReportComponent + 1).ComponentFilePath & m_ReportComponent(ReportComponent + 1).ComponentFileName)
                        ' The item count is still the count from before the deletion. Deleting row
                        ' 2 of 5 keeps row 2 selected (the next file moves up into it), while
                        ' deleting row 4 of 5 selects row 3.
                        If ReportComponent < lstReportComponents.Items.Count - 1 Then
                            SelectedFile = ReportComponent
                        Else
                            SelectedFile = ReportComponent - 1
                        End If
                        UpdateReportComponentsList(SelectedFile)
                    Case MsgBoxResult.Cancel
                        'exit
                End Select
            Case 2 'copy
                Using MacroSaveFile As New frmMacroSave
                    MacroSaveFile.LoadForm(m_CurrentReportComponentPath)
                    FormHelper.ShowModalChild(Me, MacroSaveFile)
                End Using
                ' The list is rescanned so that a newly created copy appears, and the previous row
                ' stays selected.
                Call UpdateReportComponentsList(ReportComponent)
            Case 3 'open a different folder

                Dim openFolderDialog = New FolderBrowserDialog()
                openFolderDialog.SelectedPath = CStr(m_CurrentReportComponentPath)

                Using FolderBrowserDialog As FolderBrowserDialog = openFolderDialog
                    If (FolderBrowserDialog.ShowDialog() = DialogResult.OK) Then
                        ' The backslash is appended because the folder is later joined directly to
                        ' file names. If the dialog is cancelled, the folder stays as it was, but
                        ' the list is still refreshed.
                        m_CurrentReportComponentPath = FolderBrowserDialog.SelectedPath & "\"
                    End If
                End Using
                'Update the list
                Call UpdateReportComponentsList(0)
        End Select

        Exit Sub
		
cmdAction_Click_Error: 
		
		Call errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)
		Exit Sub
		Resume
		
	End Sub
	
	''' <summary>
	''' Closes the form, asking first if there are unsaved changes. Choosing Yes closes only when
	''' the save really wrote the file; a cancelled dialog or a refused overwrite keeps the form
	''' open. Choosing Cancel keeps the form open without saving.
	''' </summary>
	Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
		
		Dim MsgBoxResult As MsgBoxResult
		
		If m_ReportFileChanges Then
			MsgBoxResult = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)
			Select Case MsgBoxResult
				Case MsgBoxResult.Yes
                    'save the report file
                    SaveReportFile(False)
                    'now close the form if the save went through
                    If Not m_ReportFileChanges Then
                        Me.Close()
                    End If
				Case MsgBoxResult.No
                    'now close the form
                    Me.Close()
				Case MsgBoxResult.Cancel
					'do nothing 
			End Select
		Else 'close the form
            Me.Close()
		End If
		
	End Sub
	
	''' <summary>
	''' Moves the selected rows of the selected-components list down by one, together with their
	''' array slots.
	''' </summary>
	Private Sub cmdMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveDown.Click
		Dim RowSelected() As Boolean
		Dim ComponentCount As Integer
		Dim Crtemp As ReportComponent
		Try
			Me.Cursor = Cursors.WaitCursor
            ' Row i is slot i + 1 of m_ReportComponentsSelected, so the slots move as resetList moves
            ' the rows: bottom-up, each selected row past an unselected one below it.
            ReDim RowSelected(lstReportComponentsSelected.Items.Count)
            For ComponentCount = 0 To lstReportComponentsSelected.Items.Count - 1
                RowSelected(ComponentCount) = lstReportComponentsSelected.GetSelected(ComponentCount)
            Next ComponentCount
            ' The array is changed only if resetList returns True, so a refused move leaves the
            ' list and the array matching.
            If resetList(1, lstReportComponentsSelected) Then
                ' Example with rows A, B, C and A, B selected. At row 1, B passes C, giving slots
                ' A, C, B, and the selection flag moves to row 2. At row 0, A now has an
                ' unselected row below it and passes C, giving C, A, B. The selected block moves
                ' down as a unit.
                For ComponentCount = lstReportComponentsSelected.Items.Count - 2 To 0 Step -1
                    If RowSelected(ComponentCount) AndAlso Not RowSelected(ComponentCount + 1) Then
                        Crtemp = m_ReportComponentsSelected(ComponentCount + 1)
                        m_ReportComponentsSelected(ComponentCount + 1) = m_ReportComponentsSelected(ComponentCount + 2)
                        m_ReportComponentsSelected(ComponentCount + 2) = Crtemp
                        RowSelected(ComponentCount) = False
                        RowSelected(ComponentCount + 1) = True
                    End If
                Next ComponentCount
                m_ReportFileChanges = True
            End If
			Me.Cursor = Cursors.Arrow
		Catch e As Exception 
			Me.Cursor = Cursors.Arrow
			System.Windows.Forms.MessageBox.Show(e.Message.ToString & System.Environment.NewLine & "Source:  " & e.Source.ToString)
			Call errMsg(Err, "cmdMoveDown_Click", MODULE_NAME, False, False)
		End Try
	End Sub
	
	''' <summary>
	''' Removes every selected row from the selected-components list and its slot from
	''' m_ReportComponentsSelected, then selects the row that took the first removed row's place.
	''' </summary>
	Private Sub cmdMoveLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveLeft.Click
		
		Dim ComponentCount As Integer
		Dim ComponentCount2 As Integer
        Dim FirstSelectedItem As Integer = -1
		Dim SelectedItem As Integer
		For ComponentCount = 0 To lstReportComponentsSelected.Items.Count - 1
			If lstReportComponentsSelected.GetSelected(ComponentCount) Then
				FirstSelectedItem = ComponentCount
				Exit For
			End If
		Next ComponentCount
		' Works from the bottom up, so that removing a row does not change the index of any
		' selected row still to be visited.
		For ComponentCount = lstReportComponentsSelected.Items.Count - 1 To 0 Step -1
			If lstReportComponentsSelected.GetSelected(ComponentCount) Then
				
				'remove from the selected macro list the macro to move
				SelectedItem = ComponentCount + 1
				' Shifts later slots down by one over the removed slot, then shrinks the array by
				' one element.
				For ComponentCount2 = SelectedItem To UBound(m_ReportComponentsSelected) - 1
					m_ReportComponentsSelected(ComponentCount2) = m_ReportComponentsSelected(ComponentCount2 + 1)
				Next ComponentCount2
                ReDim Preserve m_ReportComponentsSelected(UBound(m_ReportComponentsSelected) - 1)

                'remove selected macro in the list of selected macros
                lstReportComponentsSelected.Items.RemoveAt(ComponentCount)
			End If
		Next ComponentCount
		
		'select the next item in the selected macro list
		If lstReportComponentsSelected.Items.Count > 0 And FirstSelectedItem >= 0 Then
			' With 5 rows and rows 1 and 3 removed, 3 rows remain and row 1 (the old row 2) is
			' selected. If the removed rows were at the end, for example row 2 of 3, row 2 is now
			' out of range and the last row is selected instead.
			If FirstSelectedItem + 1 <= lstReportComponentsSelected.Items.Count Then
                lstReportComponentsSelected.SetSelected(FirstSelectedItem, True)
            Else
                lstReportComponentsSelected.SetSelected(lstReportComponentsSelected.Items.Count - 1, True)
            End If
        End If
		m_ReportFileChanges = True
    End Sub
	
	''' <summary>
	''' Appends each selected available component to the end of the selected list and the selected
	''' array, then deselects it. There is no duplicate check, so the same component can be added
	''' more than once.
	''' </summary>
	Private Sub cmdMoveRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveRight.Click
		
		Dim ComponentCount As Integer
		
		'Add selected macros to the list of selected macros
		On Error GoTo cmdMoveRight_Click_Error
		
		With lstReportComponents
			For ComponentCount = 0 To .Items.Count - 1
				If .GetSelected(ComponentCount) Then
					lstReportComponentsSelected.Items.Add(Compatibility.VB6.GetItemString(lstReportComponents, ComponentCount))
					ReDim Preserve m_ReportComponentsSelected(UBound(m_ReportComponentsSelected) + 1)
					' Available row ComponentCount is held in m_ReportComponent slot
					' ComponentCount + 1.
					m_ReportComponentsSelected(UBound(m_ReportComponentsSelected)) = m_ReportComponent(ComponentCount + 1)
					.SetSelected(ComponentCount, False)
				End If
			Next ComponentCount
		End With
		m_ReportFileChanges = True
		
        Exit Sub

cmdMoveRight_Click_Error: 
		
		Call errMsg(Err, "cmdMoveRight_Click", MODULE_NAME, False, False)
		Exit Sub
		Resume
		
	End Sub
	
	''' <summary>
	''' Moves the selected rows of the selected-components list up by one, together with their array
	''' slots.
	''' </summary>
	Private Sub cmdMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUp.Click
		Dim RowSelected() As Boolean
		Dim ComponentCount As Integer
		Dim Crtemp As ReportComponent
		Try
			Me.Cursor = Cursors.WaitCursor
            ' Row i is slot i + 1 of m_ReportComponentsSelected, so the slots move as resetList moves
            ' the rows: top-down, each selected row past an unselected one above it.
            ReDim RowSelected(lstReportComponentsSelected.Items.Count)
            For ComponentCount = 0 To lstReportComponentsSelected.Items.Count - 1
                RowSelected(ComponentCount) = lstReportComponentsSelected.GetSelected(ComponentCount)
            Next ComponentCount
            If resetList(-1, lstReportComponentsSelected) Then
                ' Example with rows A, B, C and B, C selected. At row 1, B passes A, giving slots
                ' B, A, C, and the selection flag moves to row 0. At row 2, C now has an
                ' unselected row above it and passes A, giving B, C, A.
                For ComponentCount = 1 To lstReportComponentsSelected.Items.Count - 1
                    If RowSelected(ComponentCount) AndAlso Not RowSelected(ComponentCount - 1) Then
                        Crtemp = m_ReportComponentsSelected(ComponentCount + 1)
                        m_ReportComponentsSelected(ComponentCount + 1) = m_ReportComponentsSelected(ComponentCount)
                        m_ReportComponentsSelected(ComponentCount) = Crtemp
                        RowSelected(ComponentCount) = False
                        RowSelected(ComponentCount - 1) = True
                    End If
                Next ComponentCount
                m_ReportFileChanges = True
            End If
			Me.Cursor = Cursors.Arrow
		Catch e As Exception 
			Me.Cursor = Cursors.Arrow
			System.Windows.Forms.MessageBox.Show(e.Message.ToString & System.Environment.NewLine & "Source:  " & e.Source.ToString)
			Call errMsg(Err, "cmdMoveUp_Click", MODULE_NAME, False, False)
		End Try
	End Sub
	
    ''' <summary>
    ''' Builds the form from the state LoadForm prepared. It reads the selected components, the
    ''' report name and the component folder that LoadForm set.
    ''' </summary>
    Private Sub QUICKRPT2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call UpdateReportComponentsSelectedList()

        txtReportName.Text = m_ReportName
        lblReportComponentSelectedFilename.Text = String.Empty
			 
        With cmbReportComponents
            .Items.Add(ivDictTranslate("Macros"))
            .Items.Add(ivDictTranslate("Reports"))
            .Items.Add("CDC NHSN")
            .Items.Add(ivDictTranslate("Other"))
            
        End With
			
        lblReportFilename.Text = String.Empty
        ' Setting the index raises SelectedIndexChanged, which fills the available list with the
        ' macros in the component folder.
        cmbReportComponents.SelectedIndex = 0
			
        ' Cleared last, because setting txtReportName.Text above raises TextChanged, which marks
        ' the report as changed.
        m_ReportFileChanges = False
    End Sub
	
	''' <summary>
	''' Returns the report's current path and name through the ByRef arguments. After a save, these
	''' are the chosen file; after a cancelled new report, the name is empty.
	''' </summary>
	Public Sub RetrieveFormOptions(ByRef ReportFilePath As String, ByRef ReportFileName As String)
		ReportFilePath = m_QuickAnalysisReportFile.FilePath
		ReportFileName = m_QuickAnalysisReportFile.Name
    End Sub

    ''' <summary>
    ''' Double-clicking an available component adds it to the report, the same as pressing the
    ''' move-right button.
    ''' </summary>
    Private Sub lstReportComponents_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstReportComponents.DoubleClick
        Call cmdMoveRight_Click(cmdMoveRight, New System.EventArgs())
    End Sub

    Private Sub lstReportComponents_DoubleClick()
        Call cmdMoveRight_Click(cmdMoveRight, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Double-clicking a selected component removes it, the same as pressing the move-left button.
    ''' </summary>
    Private Sub lstReportComponentsSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstReportComponentsSelected.DoubleClick
        cmdMoveLeft_Click(cmdMoveLeft, New System.EventArgs())
    End Sub


    ''' <summary>
    ''' Shows the file name stored in slot SelectedIndex + 1. For the rates entry, which has no
    ''' file, the name shown is blank.
    ''' </summary>
    Private Sub lstReportComponentsSelected_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstReportComponentsSelected.SelectedIndexChanged
        lblReportComponentSelectedFilename.Text = ivDictTranslate("File name") & " = " & m_ReportComponentsSelected(lstReportComponentsSelected.SelectedIndex + 1).ComponentFileName
    End Sub

    ''' <summary>
    ''' Saving is allowed only while the name contains something other than spaces, and any edit to
    ''' the name counts as a change to save.
    ''' </summary>
    Private Sub txtReportName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReportName.TextChanged
        cmdSave.Enabled = Trim(txtReportName.Text) <> ""
        cmdSaveAs.Enabled = Trim(txtReportName.Text) <> ""
        m_ReportFileChanges = True
    End Sub

    ''' <summary>
    ''' The Edit, Delete, Browse and Copy buttons call ModifyFile with 0, 1, 3 and 2 respectively.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        ModifyFile(0)
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ModifyFile(1)
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        ModifyFile(3)
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        ModifyFile(2)
    End Sub

    ''' <summary>
    ''' Save writes to the current file and asks for a name only when none exists yet; Save As
    ''' always shows the dialog.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveReportFile(False)
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAs.Click
        SaveReportFile(True)
    End Sub

   
End Class
End Namespace
