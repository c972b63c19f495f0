' Lets the user name a macro, choose where to save it through a save dialog, confirm any
' overwrite, and pass the seven checkbox states to SaveMacroExpertRulesParameters. LoadForm should
' run before Save is clicked, because m_MacroPath is the fallback folder and also seeds the shared
' g_CommonDialogPath. On load, Save and the checkboxes are disabled, and typing a name re-enables
' them.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Friend Class frmMacroSave
    Inherits System.Windows.Forms.Form

    Const MODULE_NAME As String = "frmMacroSave"

    ''' <summary>
    ''' Set only by LoadForm; Save reads it, so an empty value leaves both the dialog-path global
    ''' and the fallback folder empty.
    ''' </summary>
    Dim m_MacroPath As String

    Public Sub LoadForm(ByRef TheMacroPath As String)
        ' Static keeps its value between calls, so a nested call made while one is running exits
        ' at once.
        Static bLoading As Boolean
        If bLoading Then Exit Sub
        bLoading = True
        On Error GoTo LoadFormError

        m_MacroPath = TheMacroPath

        bLoading = False
        Exit Sub
LoadFormError:
        errMsg(Err, "LoadForm", MODULE_NAME, False, False)
    End Sub

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        ' Control-array index: 0 is Save, 1 is Cancel.
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
        Dim filename As String
        Dim CF_path As String

        Select Case Index
            Case 0
                '-----------------------
                'Save
                '-----------------------
                g_CommonDialogPath = m_MacroPath
                CF_path = m_MacroPath
                ' The extension check ignores case: "Run1.MCR" is kept as is, while "Run1" becomes
                ' "Run1.mcr".
                If Strings.Right(LCase(Trim(txtMacroName.Text)), 4) <> ".mcr" Then
                    filename = Trim(txtMacroName.Text) & ".mcr"
                Else
                    filename = Trim(txtMacroName.Text)
                End If
                Using dlg As New SaveFileDialog
                    dlg.AddExtension = True
                    dlg.Filter = String.Format("{0}|*.mcr|{1}|*.*", ivDictTranslate("Macro files"), ivDictTranslate("All files"))
                    dlg.InitialDirectory = g_ApplicationMacroPathCurrent
                    dlg.FileName = filename
                    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Adds a trailing backslash so that CF_path & filename gives a full path,
                        ' e.g. "C:\M\" & "a.mcr".
                        CF_path = String.Format("{0}\", IO.Path.GetDirectoryName(dlg.FileName))
                        filename = IO.Path.GetFileName(dlg.FileName)
                    Else
                        ' Clearing both values on cancel makes their concatenation empty, which
                        ' triggers the exit below.
                        filename = String.Empty
                        CF_path = String.Empty
                    End If
                End Using

                If CF_path & filename = String.Empty Then Exit Sub

                'Check if file already exists
                If FileExists(CF_path, filename, True, False) Then
                    ' If the user declines to overwrite, nothing is saved and the form stays open.
                    If Not ReplaceFile(CF_path, filename, True) Then
                        Exit Sub
                    End If
                End If

                Dim macro_name As String
                Dim selections As MacroSaveSelections

                ' Uses the raw name (not trimmed, possibly without an extension), unlike filename.
                macro_name = txtMacroName.Text
                ' Checkbox indexes 0 to 6 map in this fixed order to the selection fields.
                selections.Laboratory = chkSaveSelections.Item(0).CheckState
                selections.AnalysisType = chkSaveSelections.Item(1).CheckState
                selections.Organisms = chkSaveSelections.Item(2).CheckState
                selections.Isolates = chkSaveSelections.Item(3).CheckState
                selections.DataFiles = chkSaveSelections.Item(4).CheckState
                selections.Output = chkSaveSelections.Item(5).CheckState
                selections.IsolateAlerts = chkSaveSelections.Item(6).CheckState
                SaveMacroExpertRulesParameters("MACROS", False, CF_path, filename, 0, macro_name, selections, New ExpertRule(0) {})
                Close()

            Case 1
                Close()
        End Select
    End Sub

    Private Sub frmMacroSave_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        cmdAction.Item(0).Enabled = False
        lblSaveInstructions.Enabled = False
        For i As Integer = 0 To 6
            With chkSaveSelections(i)
                .Enabled = False
                ' All seven selections start checked.
                .CheckState = System.Windows.Forms.CheckState.Checked
            End With
        Next i

    End Sub

    Private Sub txtMacroName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMacroName.TextChanged
        ' Any non-empty text enables Save, so a name of only spaces would produce the filename
        ' ".mcr".
        cmdAction.Item(0).Enabled = (txtMacroName.Text <> "")
        lblSaveInstructions.Enabled = (txtMacroName.Text <> "")
        For i As Integer = 0 To 6
            chkSaveSelections.Item(i).Enabled = (txtMacroName.Text <> String.Empty)
        Next

    End Sub
End Class
End Namespace
