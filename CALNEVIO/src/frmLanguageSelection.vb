' Lets the user choose, for each data category (specimens, antibiotics, fields, country,
' organisms), between language 1 and the alternate language number in locAlternateLanguage. On
' load, each combo shows the current global setting. OK writes the choices into g_ProgramLanguage,
' rebuilds the language-dependent globals and rereads the laboratory configuration file if one is
' named and present. Translate opens a modal TranslationEditor for the clicked category. Every
' handler reports errors through errMsg.
Namespace CALNEVIO
Friend Class frmLanguageSelection
  Inherits System.Windows.Forms.Form
  Const MODULE_NAME As String = "frmLanguageSelection"

  ''' <summary>
  ''' Alternate language number. Any combo selection other than index 0 maps to it.
  ''' </summary>
  Dim locAlternateLanguage As Integer

  Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancel.Click

    On Error GoTo ErrHandler

    Me.Close()
    Exit Sub
ErrHandler:
    errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)
  End Sub

  Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOK.Click
    Dim i As Integer

    On Error GoTo ErrHandler

    With g_ProgramLanguage
      ' Messages always take the alternate language, whatever the combos say.
      .MessagesNumber = locAlternateLanguage
      ' Combo i maps to its category through Select Case. Index 0 stores 1, any other index stores
      ' the alternate; e.g. combo 2 at index 1 sets AntibioticsNumber to locAlternateLanguage.
      For i = 1 To 5
        If cmbLanguages(i).SelectedIndex = 0 Then
          Select Case i
            Case 1
              .SpecimensNumber = 1
            Case 2
              .AntibioticsNumber = 1
            Case 3
              .FieldsNumber = 1
            Case 4
              .CountryNumber = 1
            Case 5
              .OrganismsNumber = 1
            Case 6
              .ExpertRulesNumber = 1
          End Select
        Else
          Select Case i
            Case 1
              .SpecimensNumber = locAlternateLanguage
            Case 2
              .AntibioticsNumber = locAlternateLanguage
            Case 3
              .FieldsNumber = locAlternateLanguage
            Case 4
              .CountryNumber = locAlternateLanguage
            Case 5
              .OrganismsNumber = locAlternateLanguage
            Case 6
              .ExpertRulesNumber = locAlternateLanguage
          End Select
        End If
      Next
    End With
    ' Hiding and pumping messages first clears the form from the screen before the reload runs.
    Me.Hide()
    System.Windows.Forms.Application.DoEvents()
    ' Globals are reset to the new languages before the configuration file is reread, which only
    ' happens when a name is set and the file exists.
    SetGlobalVariablesWithLanguage()
    If (Laboratory.ConfigurationFile <> String.Empty) And _
        FileExists(g_ApplicationConfigPath, Laboratory.ConfigurationFile, False, False) Then _
          ReadConfigurationFile()
    Me.Close()
    System.Windows.Forms.Application.DoEvents()
    Exit Sub
ErrHandler:
    errMsg(Err, "cmdOK_Click", MODULE_NAME, False, False)
  End Sub

  Private Sub cmdTranslate_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdTranslate.Click
    ' Index of the clicked button in the control array, passed with the alternate language to pick
    ' what the editor translates.
    Dim Index As Integer = cmdTranslate.GetIndex(eventSender)

    On Error GoTo ErrHandler


    ' Using disposes the editor once the modal dialog returns.
    Using Translator As New TranslationEditor
      Translator.LoadFormLanguageTranslate(Index, locAlternateLanguage)
      FormHelper.ShowModalChild(Me, Translator)
    End Using
    System.Windows.Forms.Application.DoEvents()
    Exit Sub
ErrHandler:
    errMsg(Err, "cmdTranslate", MODULE_NAME, False, False)
  End Sub


  Private Sub frmLanguageSelection_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Load
    Dim idx As Integer

    On Error GoTo ErrHandler

    System.Windows.Forms.Application.DoEvents()

    With cmbLanguages.Item(1)
      If (g_ProgramLanguage.SpecimensNumber = locAlternateLanguage) Then
        ' The last item stands for the alternate language; with a single item this is also index
        ' 0.
        .SelectedIndex = .Items.Count - 1
      Else : .SelectedIndex = 0
      End If
    End With

    With cmbLanguages.Item(2)
      If (g_ProgramLanguage.AntibioticsNumber = locAlternateLanguage) Then
        .SelectedIndex = .Items.Count - 1
      Else : .SelectedIndex = 0
      End If
    End With

    With cmbLanguages.Item(3)
      If (g_ProgramLanguage.FieldsNumber = locAlternateLanguage) Then
        .SelectedIndex = .Items.Count - 1
      Else : .SelectedIndex = 0
      End If
    End With

    With cmbLanguages.Item(4)
      If (g_ProgramLanguage.CountryNumber = locAlternateLanguage) Then
        .SelectedIndex = .Items.Count - 1
      Else : .SelectedIndex = 0
      End If
    End With

    With cmbLanguages.Item(5)
      If (g_ProgramLanguage.OrganismsNumber = locAlternateLanguage) Then
        .SelectedIndex = .Items.Count - 1
      Else : .SelectedIndex = 0
      End If
    End With

    ' Any combo still without a selection (-1) falls back to its first item.
    For idx = 0 To cmbLanguages.Count - 1
      If cmbLanguages(idx).SelectedIndex < 0 Then cmbLanguages(idx).SelectedIndex = 0
    Next

    Exit Sub

ErrHandler:
    ' Reported as Form_Load. The form stays open with whatever selections were already set.
    errMsg(Err, "Form_Load", MODULE_NAME, False, False)
    Exit Sub
    Resume
  End Sub
End Class
End Namespace
