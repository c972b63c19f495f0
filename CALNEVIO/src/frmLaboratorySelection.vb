' Lets the user pick a folder of laboratory configuration files and lists each file whose
' laboratory name can be read, with its codes. The user can then run new, open, modify, copy,
' delete or EUCAST-update actions on the selected entry. LoadConfigFileList builds each list row
' from the file name and a name read from the file, and the action handlers later split that row
' on tabs to rebuild the file name, so the row layout and that parsing must stay in step. Opening
' goes through LoadConfigFile, which fills MainModule.Laboratory via ReadConfigurationFile. The
' main menus are hidden while this form is up and shown again when a laboratory is loaded or the
' form closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Namespace CALNEVIO
Friend Class frmLaboratorySelection
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Passed as the module name to every errMsg call on this form.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmGetConfigFile"

#Region "Form Control Events"
    ''' <summary>
    ''' Re-entrancy flags: each is set on entry to its handler and cleared on its exit paths, so a
    ''' second call arriving during a modal dialog or DoEvents returns at once.
    ''' </summary>
    Private inLoadConfigFile As Boolean
    Private inCmdSelectFonts As Boolean
    Private inCmdSelectLanguage As Boolean

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        Using dialog As FolderBrowserDialog = New FolderBrowserDialog
            ' The dialog opens at the current configuration path; on Cancel the path stays as it
            ' was and the list is simply reloaded from it.
            dialog.SelectedPath = g_ApplicationConfigPath
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The trailing backslash is needed because LoadConfigFileList joins the path and
                ' the file name with no separator.
                g_ApplicationConfigPath = dialog.SelectedPath + "\"
            End If
        End Using
        lblConfigurationFilePath.Text = g_ApplicationConfigPath
        LoadConfigFileList(g_ApplicationConfigPath)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo Err_cmdCancel_Click
        Close()
        Exit Sub

Err_cmdCancel_Click:
        errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)
    End Sub

    ''' <summary>
    ''' Scans ThePathName for files matching lab???.* and adds one row per file whose laboratory
    ''' name can be read. Two formats are recognised: a file starting with the configuration header,
    ''' and a file starting with a double quote. Empty files and files where no name is found get no
    ''' row. Errors go to errMsg, leaving whatever rows were already added.
    ''' </summary>
    Private Sub LoadConfigFileList(ByRef ThePathName As String)
        Dim MyIndex As Integer
        Dim TheString As String = String.Empty
        Dim TheFileName As String = String.Empty
        Dim TheInt As Integer, TheFileNumber As Integer
        Dim MyString As String = String.Empty
        Dim LaboratoryName As String = String.Empty
        Dim LabCode As String = String.Empty
        Dim CountryCode As String = String.Empty
        Dim SplitLine() As String = {}
        Dim DotPosition As Integer

        On Error GoTo Err_LoadList
        ' The 29-space buffer matches the length of the header text "[CALNEVIO CONFIGURATION
        ' FILE]" checked below, so FileGet reads exactly that many bytes.
        TheString = Space(29)
        filConfigFiles.Path = ThePathName
        filConfigFiles.Pattern = "lab???.*"
        filConfigFiles.Refresh()
        lstConfigFiles.Items.Clear()
        For TheInt = 0 To filConfigFiles.Items.Count - 1
            LaboratoryName = String.Empty
            CountryCode = String.Empty
            ' Upper-casing the name makes the code columns upper case, whatever case the file
            ' system reports.
            TheFileName = UCase(filConfigFiles.Items(TheInt))
            TheFileNumber = FreeFile()
            ' Opened in Binary mode first so LOF gives the byte length and zero-length files can
            ' be skipped without reading them.
            FileOpen(TheFileNumber, ThePathName & TheFileName, OpenMode.Binary)
            ' solo validar archivos que tengan contenido (longitud >0)...
            If LOF(TheFileNumber) <> 0 Then
                ' FileGet fills the string only to its current length, so only the first 29 bytes
                ' are read. The file is then reopened for Input so that LineInput starts again
                ' from the first line.
                FileGet(TheFileNumber, TheString, 1, False)
                FileClose(TheFileNumber)
                FileOpen(TheFileNumber, ThePathName & TheFileName, OpenMode.Input)
                ' Before checking first line for validation, clean the laboratory name variable
                LaboratoryName = String.Empty
                ' Check first line. If the first character isn't [, the file is not valid
                ' If the first character is [, keep reading until the file can be validated or the file ends
                ' VALIDATE > Comparing with UCase to be case insensitive while searching for the string identifier
                '            Trimming the current line to remove extra spaces
                If Trim(UCase(TheString)) = "[CALNEVIO CONFIGURATION FILE]" Then
                    ' LineInput starts again at the header line, which never matches. The first
                    ' line starting with LABORATORY NAME, in any case, supplies the trimmed text
                    ' after its first "="; if there is none, the name stays empty and the file
                    ' gets no row.
                    Do While Not EOF(TheFileNumber)
                        MyString = LineInput(TheFileNumber)
                        If UCase(VB.Left(MyString, 15)) = "LABORATORY NAME" Then
                            LaboratoryName = Trim(Mid(MyString, InStr(MyString, "=") + 1))
                            Exit Do
                        End If
                    Loop
                Else
                    ' Chr(34) is a double quote. The first line is split on commas by
                    ' ParseDelimitedLine, and the name is taken from SplitLine(1), converted with
                    ' AsciiToAnsi, only when MyIndex comes back as 1.
                    If VB.Left(TheString, 1) = Chr(34) Then
                        MyString = LineInput(TheFileNumber)
                        ' solo las 3 primeras columnas son validas
                        ParseDelimitedLine(MyString, ",", True, MyIndex, SplitLine, 2, False)
                        If MyIndex <> 1 Then
                            LaboratoryName = String.Empty
                        Else
                            LaboratoryName = AsciiToAnsi(SplitLine(1))
                        End If
                    End If
                End If
                ' The file is closed before the name checks, so the Continue For below never
                ' leaves a handle open.
                FileClose(TheFileNumber)
                ' assume file name is LAByyy.xxx
                DotPosition = InStr(TheFileName, ".")
                ' nombre no tiene 3 posisiones para codigo
                If DotPosition < 6 Then Continue For
                ' Example: LAB001.ESP has its dot at position 7, so the code after LAB is
                ' Mid(name, 4, 3) = "001" and the extension is "ESP". Each part is padded with
                ' spaces and cut to 3 characters, so LAB12.X gives "12 " and "X  ". Names with no
                ' dot, or with the dot before position 6, were skipped just above.
                LabCode = VB.Left(Mid(TheFileName, 4, DotPosition - 4) & Space(3), 3)
                CountryCode = VB.Left(Mid(TheFileName, DotPosition + 1) & Space(3), 3)
                If LaboratoryName <> String.Empty Then
                    ' The row is five spaces, the code after LAB, two tabs, two spaces, the
                    ' extension, a tab, ten spaces and the name. LoadConfigFile, the copy
                    ' reselection and the delete and EUCAST actions all split or search this exact
                    ' layout.
                    lstConfigFiles.Items.Add("     " & LabCode & Chr(9) & Chr(9) & "  " & CountryCode & Chr(9) & Space(10) & LaboratoryName)
                End If
            Else
                FileClose(TheFileNumber)
            End If
        Next
        ' Selecting the first row gives the action buttons something to work on, since every
        ' action except New returns at once when nothing is selected.
        If lstConfigFiles.Items.Count > 0 Then lstConfigFiles.SelectedIndex = 0
        Exit Sub

Err_LoadList:
        errMsg(Err, "LoadList", MODULE_NAME, False, False)
    End Sub
    ''' <summary>
    ''' Turns the selected row back into two codes, stores them and the rebuilt file name in
    ''' MainModule.Laboratory, then has ReadConfigurationFile load that file. Empty text, no
    ''' selection or a failed read jump to Err_LoadConfigFile. The codes and file name are set
    ''' before the read, so they stay set even when the read fails. An exception is shown in a
    ''' message box and ends the same way, with menus shown and the flag cleared.
    ''' </summary>
    Private Sub LoadConfigFile()
        Dim intLineNumber As Integer
        Dim theString As String
        Dim SplitLine() As String
        Dim bLoaded As Boolean

        If inLoadConfigFile Then Exit Sub
        inLoadConfigFile = True
        bLoaded = False
        Try
            'Form solo tiene control del teclado en la carga del archivo de configuracion.
            '2009.02.13 Para evitar problemas de validacion (en el caso de elegir mas de
            ' un Lab, se pasa a cargarlo?)
            If lstConfigFiles.Text = String.Empty Then
                GoTo Err_LoadConfigFile
            End If
            If lstConfigFiles.SelectedIndex = -1 Then GoTo Err_LoadConfigFile
            ' REad line into two values, one for country code and the other for lab code
            ReDim SplitLine(3)
            ' The row written by LoadConfigFileList is split on tabs, and fields 1 and 3 are used
            ' as the code after LAB and the extension. Changing the row's tabs or spacing changes
            ' what these indices pick up.
            ParseDelimitedLine(lstConfigFiles.Text, Chr(9), True, intLineNumber, SplitLine, 3, False)
            MainModule.Laboratory.CountryCode = SplitLine(1)
            MainModule.Laboratory.LaboratoryCode = SplitLine(3)

            ' Rebuilt in file-name order, for example "001" and "ESP" give LAB001.ESP; the delete
            ' and EUCAST actions build it the same way.
            MainModule.Laboratory.ConfigurationFile = "LAB" & MainModule.Laboratory.CountryCode & "." & MainModule.Laboratory.LaboratoryCode
            ' If this is the first call, read the file to create the laboratory structure
            If Not bLoaded Then
                If Not ReadConfigurationFile() Then
                    ' 2009.01.20 Cambiado para que muestre los labs nuevos, aunque la carga de uno no funcione
                    bLoaded = False
                    GoTo Err_LoadConfigFile
                End If
                bLoaded = True
            End If
            MainModule.Laboratory.ConfigFileVersion = "g"
            If MainModule.Laboratory.ConfigFileVersion <= "f" Then
                theString = MainModule.Laboratory.ConfigurationFile & ":  " & ivDictTranslate("This configuration file is from CALNEVIO for DOS.")
                theString = theString & vbCrLf & ivDictTranslate("You must update this file to use CALNEVIO.")
                theString = theString & vbCrLf & vbCrLf & ivDictTranslate("Do you want to update the file now?")
                MsgBox(theString, MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, ivDictTranslate("Update laboratory configuration"))
            End If
' Reached both by falling through on success and by GoTo on failure, so the menus come back and
' the flag is cleared either way.
Err_LoadConfigFile:
            MDICalnevio.SetMenuVisibility(True)
            inLoadConfigFile = False
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & _
                            "Source:  " & ex.Source.ToString)
            MDICalnevio.SetMenuVisibility(True)
            inLoadConfigFile = False
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Handles a control array whose buttons are told apart by index 0 to 5; every action but New
    ''' (index 0) needs a selected row. The wait cursor set here is put back on both the normal and
    ''' the error exit.
    ''' </summary>
    Private Sub cmdLaboratoryAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLaboratoryAction.Click
        Dim Index As Integer = cmdLaboratoryAction.GetIndex(eventSender)
        Dim bMakeNewLaboratory As Boolean
        Dim CurrentItem As Integer
        Dim ConfigurationFileName As String
        Dim SplitLine() As String
        Dim i As Integer
        Dim MyCountryCode As String
        Dim MyLabCode As String
        Dim MyConfigurationFile As String
        Dim OldLaboratoryCode As String = String.Empty
        On Error GoTo Err_cmdLaboratoryAction
        If (Index <> 0 And lstConfigFiles.SelectedIndex < 0) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        Select Case Index
            Case 0 ' Nuevo
                ' New: default laboratory data is created first, then the configuration form is
                ' shown modally, and this form closes once it returns.
                Call CreateNewLabDefault(False)
                MDICalnevio.SetMenuVisibility(True)
                Using new_form As frmLaboratoryConfiguration = New frmLaboratoryConfiguration
                    FormHelper.ShowModalChild(Me, new_form)
                End Using
                Me.Close()
            Case 1 ' Open
                Call LoadConfigFile()
                Me.Close()
            Case 2 ' Modificar
                ' Modify loads the laboratory and closes this form first; the configuration form
                ' opens only if ConfigurationFile is not empty afterwards.
                Call LoadConfigFile()
                Me.Close()
                If MainModule.Laboratory.ConfigurationFile = String.Empty Then
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                End If
                Using new_form As frmLaboratoryConfiguration = New frmLaboratoryConfiguration
                    FormHelper.ShowModalChild(Me, new_form)
                End Using

            Case 3 ' Copiar
                Call LoadConfigFile()
                If MainModule.Laboratory.ConfigurationFile = String.Empty Then
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                End If
                Using frmLabCopyCreate As frmLaboratoryCopyCreate = New frmLaboratoryCopyCreate
                    frmLabCopyCreate.p_CopyOrCreate = "COPY"
                    FormHelper.ShowModalChild(Me, frmLabCopyCreate)
                    With frmLabCopyCreate
                        ' When the copy dialog reports a new laboratory, the old code is kept so
                        ' references to it can be renamed, and the loaded laboratory takes the new
                        ' codes and name before saving.
                        If .p_MakeNewLaboratory Then
                            bMakeNewLaboratory = True
                            OldLaboratoryCode = MainModule.Laboratory.LaboratoryCode
                            MainModule.Laboratory.CountryCode = .p_NewCountryCode
                            MainModule.Laboratory.LaboratoryName = .p_NewLaboratoryName
                            MainModule.Laboratory.LaboratoryCode = .p_NewLaboratoryCode
                        End If
                    End With
                End Using
                If bMakeNewLaboratory Then
                    ' update all references in this lab to this changes
                    For i = 1 To UBound(Locations)
                        With Locations(i)
                            If SmartLowerCase(.LocationInstitution) = _
                            SmartLowerCase(OldLaboratoryCode) _
                            Then
                                .LocationInstitution = SmartLowerCase(MainModule.Laboratory.LaboratoryCode)
                            End If
                        End With
                    Next
                    For i = 1 To UBound(Institutions)
                        With Institutions(i)
                            If SmartLowerCase(.Code) = _
                            SmartLowerCase(OldLaboratoryCode) Then
                                .Code = SmartLowerCase(MainModule.Laboratory.LaboratoryCode)
                                .Text = MainModule.Laboratory.LaboratoryName
                            End If
                        End With
                    Next
                    ' Saves under the new codes, then reloads the list and selects the row holding
                    ' the first code, two tabs, two spaces and the second code, which is the
                    ' layout LoadConfigFileList writes.
                    SaveConfigurationFile()
                    LoadConfigFileList(g_ApplicationConfigPath)
                    ' seleccionar el nuevo lab
                    With lstConfigFiles
                        For i = 0 To .Items.Count - 1
                            If InStr(VB6.GetItemString(lstConfigFiles, i), MainModule.Laboratory.CountryCode & Chr(9) & Chr(9) & "  " & MainModule.Laboratory.LaboratoryCode) Then
                                .SelectedIndex = i
                                Exit For
                            End If
                        Next
                    End With
                End If

            Case 4 ' Borrar
                ' The index is kept so a nearby row can be selected once the file is gone.
                ' Example: with three rows and index 2 deleted, two remain, so index 1 is
                ' selected; deleting the only row gives -1, which leaves nothing selected.
                CurrentItem = lstConfigFiles.SelectedIndex
                ReDim SplitLine(3)
                ParseDelimitedLine(lstConfigFiles.Text, Chr(9), True, 0, SplitLine, 3, False)
                MyCountryCode = SplitLine(1)
                MyLabCode = SplitLine(3)
                ConfigurationFileName = "LAB" & MyCountryCode & "." & MyLabCode
                ' Nothing is deleted unless the user answers OK; Cancel leaves both the file and
                ' the list unchanged.
                Select Case MsgBox(ConfigurationFileName & ":  " & _
                ivDictTranslate("Do you want to delete this laboratory?"), MsgBoxStyle.OkCancel _
                Or MsgBoxStyle.Exclamation, Nothing)
                    Case MsgBoxResult.Ok
                        ' Delete file
                        Kill(g_ApplicationConfigPath & ConfigurationFileName)
                        LoadConfigFileList(g_ApplicationConfigPath)

                        If CurrentItem < lstConfigFiles.Items.Count Then
                            lstConfigFiles.SelectedIndex = CurrentItem
                        Else
                            lstConfigFiles.SelectedIndex = CurrentItem - 1
                        End If

                        ' Now, check if the deleted laboratory was loaded
                        If (Not String.IsNullOrEmpty(MainModule.Laboratory.ConfigurationFile)) AndAlso (ConfigurationFileName = MainModule.Laboratory.ConfigurationFile) Then
                            ' The actual laboratory was deleted, so, reset all laboratory variables
                            MainModule.Laboratory = New Laboratory
                            ' If the deleted file was the loaded one, MainModule.Laboratory is
                            ' replaced by a new Laboratory object and the menus are hidden again,
                            ' as on form load.
                            MDICalnevio.SetMenuVisibility(False)
                        End If
                    Case MsgBoxResult.Cancel
                End Select

            Case 5 ' update EUCAST
                ReDim SplitLine(3)
                ParseDelimitedLine(lstConfigFiles.Text, Chr(9), True, 0, SplitLine, 3, False)
                MyCountryCode = SplitLine(1)
                MyLabCode = SplitLine(3)
                MyConfigurationFile = "LAB" & MyCountryCode & "." & MyLabCode

                ' The EUCAST update uses the same row parsing and file-name rule as delete, with
                ' the folder passed separately.
                UpdateLabEUCAST(g_ApplicationConfigPath, MyConfigurationFile)
        End Select
        Me.Cursor = Cursors.Arrow
        Exit Sub
Err_cmdLaboratoryAction:
        ' The cursor is reset here because the error jump skips the normal reset.
        Me.Cursor = Cursors.Arrow
        errMsg(Err, "cmdLaboratoryAction", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' After the font dialog closes, g_ScreenFont is applied to this form so it shows the choice at
    ''' once. On error, Resume goes to the exit label so the flag is still cleared and the button
    ''' keeps working.
    ''' </summary>
    Private Sub cmdSelectFonts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectFonts.Click
        If inCmdSelectFonts Then Exit Sub
        inCmdSelectFonts = True
        On Error GoTo Err_cmdSelectFonts
        Using new_form As frmFontSelection = New frmFontSelection
            FormHelper.ShowModalChild(Me, new_form)
        End Using
        AdjustScreenFonts(Me, g_ScreenFont)
        Me.Refresh()
Err_cmdSelectFonts_exit:
        inCmdSelectFonts = False
        Exit Sub
Err_cmdSelectFonts:
        errMsg(Err, "cmdSelectFonts_Click", MODULE_NAME, False, False)
        Resume Err_cmdSelectFonts_exit
    End Sub

    ''' <summary>
    ''' Same guard pattern as the font handler: the flag is cleared on both the normal and the error
    ''' path.
    ''' </summary>
    Private Sub cmdSelectLanguage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectLanguage.Click
        If inCmdSelectLanguage Then Exit Sub
        inCmdSelectLanguage = True
        On Error GoTo Err_cmdSelectLanguage

        Using new_form As frmLanguageSelection = New frmLanguageSelection
            FormHelper.ShowModalChild(Me, new_form)
        End Using
        Me.Refresh()
        Application.DoEvents()
Err_cmdSelectLanguage_exit:
        inCmdSelectLanguage = False
        Exit Sub
Err_cmdSelectLanguage:
        errMsg(Err, "cmdSelectLanguage_Click", MODULE_NAME, False, False)
        Resume Err_cmdSelectLanguage_exit

    End Sub

    ''' <summary>
    ''' The menus stay hidden while no laboratory is chosen; FormClosed shows them again.
    ''' </summary>
    Private Sub frmLaboratorySelection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MDICalnevio.SetMenuVisibility(False)
        LoadConfigFileList(g_ApplicationConfigPath)
        lblConfigurationFilePath.Text = g_ApplicationConfigPath
    End Sub

    Private Sub frmLaboratorySelection_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Pending messages are processed before the menus are shown again.
        Application.DoEvents()
        MDICalnevio.SetMenuVisibility(True)
    End Sub

    Private Sub lstConfigFiles_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstConfigFiles.DoubleClick
        ' A double-click acts like the Open button, element 1 of the array.
        cmdLaboratoryAction_Click(cmdLaboratoryAction.Item(1), New System.EventArgs())
    End Sub

    Private Sub lstConfigFiles_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstConfigFiles.KeyPress
        Dim keyAscii As Integer = Asc(eventArgs.KeyChar)
        ' Enter runs Open. Setting the character to 0 and Handled stops the list box from
        ' processing the key itself, while other keys pass through unchanged.
        If keyAscii = 13 Then 'ENTER KEY
            keyAscii = 0
            cmdLaboratoryAction_Click(cmdLaboratoryAction.Item(1), New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(keyAscii)
        If keyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
#End Region
End Class
End Namespace
