Imports CALNEVIO

' TranslationEditor, the antibiotics list (2): the English phrases of the list file are shown read-only, in the
' file's order, under its header line, each beside its translation.
Public Class TranslationEditorTests

    <Fact>
    Public Sub Load_ListsTheEnglishPhrasesOfTheListFileInItsOrder_EachBesideItsTranslation()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "vbtranslate_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        Try
            IO.File.WriteAllLines(folder & "langabx.txt", {"ENGLISH" & vbTab & "FRENCH", "Amikacin" & vbTab & "Amikacine", "Ampicillin" & vbTab & "Ampicilline"})
            Globals.s_applicationLanguagePath = folder
            Using form As New TranslationEditor()
                form.LoadFormLanguageTranslate(2, 1)
                form.Show()
                Dim grid As DataGridView = form.DataGridView1
                Assert.Equal(2, grid.Rows.Count)
                Assert.Equal("Amikacin", grid.Rows(0).Cells(0).Value)
                Assert.Equal("Ampicillin", grid.Rows(1).Cells(0).Value)
                Assert.True(grid.Columns(0).ReadOnly)
                Assert.Equal(2, grid.Columns.Count)
                Assert.Equal("Amikacine", grid.Rows(0).Cells(1).Value)
                Assert.Equal("Ampicilline", grid.Rows(1).Cells(1).Value)
            End Using
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub
End Class
