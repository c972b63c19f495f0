' Lists the macro definition files (*.mcr) in a folder and lets the user create, view, delete or
' pick one. A caller sets the folder with LoadMacroMain before the form loads. The Load event then
' fills the list through UpdateMacroList, which New, Delete and Browse call again after changing
' the folder or its files. m_MacroFileNames runs parallel to the list box with a one-slot offset,
' so every handler reads entry SelectedIndex + 1. Choosing Load records the pick and closes the
' form, and the caller then reads the result with RetrieveFormOptions.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Resources
Imports System.Windows.Forms
Imports CALNEVIO.ArrayUtilities
Imports CALNEVIO.Languages
Imports CALNEVIO.Utils
Imports TorroTec
Imports TorroTec.ADOdb_Connection_Definitions
Imports TorroTec.CodeLibrary
Imports TorroTec.DataTableUtils
Imports TorroTec.DateTimeExtensions
Imports TorroTec.DateTimeParsing
Imports TorroTec.FormHelper
Imports TorroTec.FormTemplate
Imports TorroTec.TempTables
Imports TorroTec.TorroTec_Resources

Namespace CALNEVIO
Friend Class frmMacroMain
	Inherits FormTemplate

	'
	' This form procedure contains the procedures for
	' entering and maintaining the Macro definitions.
	'
	Private Const MODULE_NAME As String = "frmMacroMain"

    ''' <summary>
    ''' Folder whose .mcr files are listed; set by LoadMacroMain and changed by Browse.
    ''' </summary>
    Private m_CurrentMacroPath As String
    ''' <summary>
    ''' Slot 0 is left empty; entry i + 1 holds the file behind list box row i.
    ''' </summary>
    Private m_MacroFileNames() As FileName
    Private m_MacroFilePath As String
    Private m_MacroFileName As String
    ''' <summary>
    ''' Set True only when the form closes through Load, so closing by Exit or the window box leaves
    ''' it False.
    ''' </summary>
    Private m_LoadParameters As Boolean = False


    ''' <summary>
    ''' Fills the form caption and button captions from the resource strings for the current
    ''' language.
    ''' </summary>
    Protected Overrides Sub ApplyTranslations()
        ' Set language text
        ' e.g. Me.Label1.Text = "English Label Text"  
        Me.Text = Resources.MacroDefinitions
        Me.cmdBrowse.Text = Resources.Browse1
        Me.cmdExit.Text = Resources.Exit1
        Me.cmdDelete.Text = Resources.Delete1
        Me.cmdNew.Text = Resources.New1
        Me.cmdLoad.Text = Resources.Load1
        Me.cmdEdit.Text = Resources.Edit1
    End Sub

    ''<Summary>
    '' Present the form to the user.
    ''</Summary>
    ''<param name = "TheMacroFilePath">File path for the macros.</param>
    ''<remarks></remarks>
    Public Sub LoadMacroMain(ByVal TheMacroFilePath As String)

        ' An empty or Nothing argument falls back to the application's current macro folder.
        If String.IsNullOrEmpty(TheMacroFilePath) Then
            m_CurrentMacroPath = Globals.ApplicationMacroPathCurrent
        Else
            m_CurrentMacroPath = TheMacroFilePath
        End If

    End Sub

    ''<Summary>
    '' Loads the given file info.
    ''</Summary>
    ''<param name = "selectedMacro">The macro file to select.</param>
    ''<remarks></remarks>
    Private Sub UpdateMacroList(Optional ByVal selectedMacro As String = "")

        Try

            Dim macroName As String = String.Empty
            Dim errorMessage As String = String.Empty
            Dim theButton As Button = New Button
            Dim macroFiles(-1) As FileName
            Dim criteria(-1) As Criteria
            Dim theAnalysisExportFiles As AnalysisExportFiles
            Dim macroOption As Boolean

            ' Clear contents..
            Me.lblMacroDirectory.Text = m_CurrentMacroPath
            Me.MacroListBox.Items.Clear()

            'Get list of macro filenames in a file path
            ReDim m_MacroFileNames(0)

            macroName = String.Empty
            errorMessage = String.Empty

            ' If the folder is missing this throws, and the Catch below reports it with the list
            ' already cleared.
            Dim listOfMacroFiles As FileInfo() = New DirectoryInfo(m_CurrentMacroPath).GetFiles("*.mcr")

            For Each theFileInfo As FileInfo In listOfMacroFiles
                Dim dbtype As String = "OTHER"
                Dim macroFileName As String = theFileInfo.Name
                Dim logError As Boolean = True
                Dim expressionCount As Integer = 0
                Dim outputMode As OutputModes = OutputModes.NotSet

                ' Each file is parsed with the macro reader. Only files it reads successfully are
                ' listed, under the name left in macroName, so unreadable files are skipped
                ' without a message.
                Dim macroNameResult As Boolean = modAnalysisRoutines.MacroAnalyses.ReadRunMacro(dbtype, m_CurrentMacroPath, macroFileName, logError, errorMessage, macroName, expressionCount, False, False, macroFiles, criteria, outputMode, theAnalysisExportFiles, macroOption, -1, False, DateTime.MinValue, DateTime.MinValue, -1, 20, 20, False)

                If macroNameResult Then
                    ' macro file successfully read
                    ' add name to list box
                    MacroListBox.Items.Add(macroName)
                    ' add file name to array of file names, with number parallel to listbox entry
                    ReDim Preserve Me.m_MacroFileNames(UBound(Me.m_MacroFileNames) + 1)
                    Me.m_MacroFileNames(UBound(Me.m_MacroFileNames)) = New FileName(theFileInfo.Name, m_CurrentMacroPath)

                End If

            Next

            If MacroListBox.Items.Count > 0 Then
                ' Reselects a macro by its displayed name, such as one just created, and otherwise
                ' picks the first row. Setting the selection raises SelectedIndexChanged, which
                ' fills the file name label.
                If Not String.IsNullOrEmpty(selectedMacro) AndAlso MacroListBox.Items.Contains(selectedMacro) Then
                    MacroListBox.SelectedItem = selectedMacro
                Else
                    MacroListBox.SelectedIndex = 0
                End If
            Else
                ' With nothing listed no selection event fires, so the label is cleared here.
                lblMacroFileName.Text = String.Empty
            End If


        Catch ex As Exception
            ' The error goes to the shared handler and is not rethrown; rows added before the
            ' failure stay in the list.
            SystemErrorHandler(ex, "UpdateMacroList", MODULE_NAME, False, False, False)
        End Try
    End Sub

    Private Sub frmMacroMain_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        UpdateMacroList()
    End Sub


    Private Sub lstMacroList_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MacroListBox.SelectedIndexChanged

        If MacroListBox.SelectedIndex < 0 Then Exit Sub
        ' Row index plus one because of the unused slot 0.
        lblMacroFileName.Text = Resources.FileName & " = " & m_MacroFileNames(MacroListBox.SelectedIndex + 1).FileName
    End Sub

    Private Sub MacroListBox_DoubleClick(ByVal s As Object, ByVal e As EventArgs) Handles MacroListBox.DoubleClick
        ' Double-clicking a row acts the same as pressing Load.
        cmdLoad.PerformClick()
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click

        Dim lastNdx As Integer = MacroListBox.SelectedIndex
        Dim macroName As String = String.Empty
        Using theNewMacroCreationForm As NewMacroCreationForm = New NewMacroCreationForm
            theNewMacroCreationForm.LoadForm(m_CurrentMacroPath)

            ' Set its parent.
            ShowModalChild(Me, theNewMacroCreationForm, False, FormStartPosition.CenterParent)

            ' Name of the macro the creation form made, passed on so the refreshed list selects
            ' it.
            macroName = theNewMacroCreationForm.RetrieveMacroName()
        End Using

        UpdateMacroList(macroName)

    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click

        Dim lastNdx As Integer
        lastNdx = MacroListBox.SelectedIndex
        If lastNdx < 0 Then Exit Sub

        m_MacroFilePath = m_MacroFileNames(lastNdx + 1).FilePath
        m_MacroFileName = m_MacroFileNames(lastNdx + 1).FileName

        ' Indicate that the form should be closed leaving the
        ' loaded comments available for the caller.
        m_LoadParameters = True
        ' The form closes only after m_LoadParameters is set, and that flag is what tells the
        ' caller a macro was chosen.
        Me.Close()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click

        Dim lastNdx As Integer

        ' Get the macro definition and display for modification.
        lastNdx = MacroListBox.SelectedIndex
        If lastNdx < 0 Then Exit Sub

        ' Use the viewer form to view the file
        Using frmViewer As frmViewTextFile = New frmViewTextFile
            ' Set the parameters
            frmViewer.p_TextFilePath = m_MacroFileNames(lastNdx + 1).FilePath
            ' The viewer is shown modally. The list is not refreshed afterwards, so a changed
            ' macro name shows only after the next refresh.
            frmViewer.p_TextFileName = m_MacroFileNames(lastNdx + 1).FileName

            ' Set its parent.
            ShowModalChild(Me, frmViewer, False, FormStartPosition.CenterParent)
        End Using


    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        Dim lastNdx As Integer
        Dim msgAns As MsgBoxResult

        lastNdx = MacroListBox.SelectedIndex
        If lastNdx < 0 Then Exit Sub

        ' Confirm that the user wants to delete this macro.
        msgAns = MsgBox(MacroListBox.Text & vbCr & vbCr & Resources.DoYouWantToDeleteThisMacro, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question)
        If msgAns = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        ' Deletes the file on disk, after which the list is rebuilt from the folder rather than
        ' edited in place.
        Kill(m_MacroFileNames(lastNdx + 1).FilePath & m_MacroFileNames(lastNdx + 1).FileName)

        ' Update the screen.
        UpdateMacroList()

        ' Reset the position.
        If lastNdx <= MacroListBox.Items.Count - 1 Then
            ' Keeps the same row, which now shows the next macro. If the deleted macro was last,
            ' the selection moves up one. For example, with 4 macros and row 3 deleted, 3 remain;
            ' 3 > 2, so row 2 is selected. Deleting the only macro gives Min(-1, -1) = -1, which
            ' leaves no selection.
            MacroListBox.SelectedIndex = lastNdx
        Else
            MacroListBox.SelectedIndex = Math.Min(lastNdx - 1, MacroListBox.Items.Count - 1)
        End If

    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        Dim lastNdx As Integer

        lastNdx = MacroListBox.SelectedIndex
        Try
            Me.Cursor = Cursors.WaitCursor
            Using selectFolder As SelectFolderDialog = New SelectFolderDialog(m_CurrentMacroPath, "", True)
                ' The folder changes only when the dialog returns OK; the list is refreshed either
                ' way.
                If ShowModalChild(Me, selectFolder, False, FormStartPosition.CenterParent) = DialogResult.OK Then
                    m_CurrentMacroPath = selectFolder.SelectedPath
                End If
            End Using
        Finally
            ' Placed in Finally so the cursor is restored even if the dialog throws.
            Me.Cursor = Cursors.Arrow
        End Try

        ' retrieve macro files from correct file, and add to list box
        UpdateMacroList()

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Public Sub RetrieveFormOptions(ByRef loadParameters As Boolean, ByRef macroFilePath As String, ByRef macroFileName As String)

        ' Returns the folder now being browsed and the file name stored by Load; the name stays
        ' unset unless Load was used.
        loadParameters = m_LoadParameters
        macroFilePath = m_CurrentMacroPath
        macroFileName = m_MacroFileName

    End Sub


End Class
End Namespace
