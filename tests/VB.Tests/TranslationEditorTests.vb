Imports CALNEVIO

' TranslationEditor, the antibiotics list (2): the English phrases of the list file are shown read-only, in the
' file's order, under its header line, each beside its translation; the specimen types (1): the English code and
' name of each type beside those of the language being translated.
Public Class TranslationEditorTests

    ' Shows the editor; the messages its load shows are closed and their texts returned.
    Private Shared Function ShowClosingMessages(ByVal editor As Form) As List(Of String)
        ' Forms that are open before the editor is shown are remembered, so that only windows
        ' opened by its load are recorded and closed.
        Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim messages As New List(Of String)
        ' Every 50 milliseconds a tick closes any new visible window and records its title, so a
        ' window shown by the load cannot hold Show open. The Using block stops the timer once
        ' Show returns.
        Using timer As New Timer()
            timer.Interval = 50
            AddHandler timer.Tick, Sub()
                                       ' The open forms are copied with ToList because closing a
                                       ' form changes Application.OpenForms while it is being
                                       ' walked.
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If f IsNot editor AndAlso Not before.Contains(f) AndAlso f.Visible Then
                                               messages.Add(f.Text)
                                               f.Close()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            editor.Show()
        End Using
        Return messages
    End Function

    <Fact>
    Public Sub Load_ListsTheEnglishPhrasesOfTheListFileInItsOrder_EachBesideItsTranslation()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "vbtranslate_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        Try
            ' The list file is tab-separated: a header naming English and the translated language,
            ' then one English phrase and its translation per line. The same content serves as the
            ' expert-rules file.
            IO.File.WriteAllLines(folder & "langabx.txt", {"ENGLISH" & vbTab & "FRENCH", "Amikacin" & vbTab & "Amikacine", "Ampicillin" & vbTab & "Ampicilline"})
            IO.File.Copy(folder & "langabx.txt", folder & "langexp.txt")
            Globals.s_applicationLanguagePath = folder
            ' the antibiotics (2), and the expert rules (6), whose file has the same layout
            For Each list As Integer In {2, 6}
                Using form As New TranslationEditor()
                    form.LoadFormLanguageTranslate(list, 1)
                    Assert.Empty(ShowClosingMessages(form))
                    Dim grid As DataGridView = form.DataGridView1
                    ' Two rows for two phrase lines shows that the header line becomes no row.
                    ' Column 0 holds the English phrase, read-only, and column 1 its translation.
                    Assert.Equal(2, grid.Rows.Count)
                    Assert.Equal("Amikacin", grid.Rows(0).Cells(0).Value)
                    Assert.Equal("Ampicillin", grid.Rows(1).Cells(0).Value)
                    Assert.True(grid.Columns(0).ReadOnly)
                    Assert.Equal(2, grid.Columns.Count)
                    Assert.Equal("Amikacine", grid.Rows(0).Cells(1).Value)
                    Assert.Equal("Ampicilline", grid.Rows(1).Cells(1).Value)
                End Using
            Next
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub Load_ListsTheSpecimenTypesWithTheirTranslatedCodesAndNames()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "vbtranslate_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        ' Each specimen line has a type, then the English code and name, then the translated code
        ' and name.
        IO.File.WriteAllLines(folder & "SPCLISTE.TXT", {"TYPE" & vbTab & "ENGLISH" & vbTab & "ENGLISH" & vbTab & "FRENCH" & vbTab & "FRENCH",
                                                        "1" & vbTab & "bl" & vbTab & "Blood" & vbTab & "sa" & vbTab & "Sang",
                                                        "1" & vbTab & "ur" & vbTab & "Urine" & vbTab & "ur" & vbTab & "Urine (fr)"})
        Globals.s_applicationCodePath = folder
        Using form As New TranslationEditor()
            form.LoadFormLanguageTranslate(1, 2)
            Dim messages As List(Of String) = ShowClosingMessages(form)
            ' The folder is deleted right after Show, so the grid checked below must have been
            ' filled during the load and not read later from the file.
            IO.Directory.Delete(folder, True)
            Assert.Empty(messages)
            Dim grid As DataGridView = form.DataGridView1
            Assert.Equal(2, grid.Rows.Count)
            ' Four columns means the leading type field is not shown. Each row reads English code,
            ' English name, translated code, translated name.
            Assert.Equal(4, grid.Columns.Count)
            Assert.Equal({"bl", "Blood", "sa", "Sang"}, From c As DataGridViewCell In grid.Rows(0).Cells Select CStr(c.Value))
            Assert.Equal({"ur", "Urine", "ur", "Urine (fr)"}, From c As DataGridViewCell In grid.Rows(1).Cells Select CStr(c.Value))
        End Using
    End Sub
End Class
