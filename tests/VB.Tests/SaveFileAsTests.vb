Imports CALNEVIO

' frmSaveFileAs: a new name typed without an extension takes the chosen format's, in the folder shown.
Public Class SaveFileAsTests

    <Fact>
    Public Sub Ok_ANewGraphNameTakesTheChosenFormatsExtensionInTheOutputFolder()
        ' A fresh temporary folder for each run keeps the test away from real files. GetFullPath
        ' in the assertion smooths over the trailing separator and the form of the path.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "vbsaveas_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        Try
            Globals.s_applicationOutputPathCurrent = folder
            Dim path As String = String.Empty, name As String = String.Empty, format As String = String.Empty
            Dim accepted As Boolean
            Using form As New frmSaveFileAs()
                ' GetOutputFileName primes the form for a graph before it is shown. The path it
                ' gives back is the output folder set above.
                form.GetOutputFileName(path, name, "GRAPH", format, String.Empty, String.Empty)
                form.Show()
                ' Format entry 4 is the PNG format, so the bare name chart gains .png and the
                ' format comes back as PNG.
                form.cmbFileFormats.SelectedIndex = 4
                form.txtFileName.Text = "chart"
                form.cmdOK.PerformClick()
                ' RetrieveFormOptions hands back the path, name, format and accepted flag through
                ' its ByRef arguments once OK has been clicked.
                form.RetrieveFormOptions(path, name, format, accepted)
            End Using
            Assert.True(accepted)
            Assert.Equal("chart.png", name)
            Assert.Equal("PNG", format)
            Assert.Equal(IO.Path.GetFullPath(folder), IO.Path.GetFullPath(path))
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub Ok_ANewDataFileNameTakesTheLaboratoryCodeExtensionAndTheDataFileFormat()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "vbsaveas_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        ' The data path and laboratory code are globals that the form reads, so they are saved
        ' here and restored in Finally.
        Dim oldDataPath As String = Globals.s_applicationDataPathCurrent
        Dim oldLaboratoryCode As String = Globals.Laboratory.LaboratoryCode
        Try
            Globals.s_applicationDataPathCurrent = folder
            Globals.Laboratory.LaboratoryCode = "LAB"
            Dim path As String = String.Empty, name As String = String.Empty, format As String = String.Empty
            Dim accepted As Boolean
            Using form As New frmSaveFileAs()
                form.GetOutputFileName(path, name, DataFileFormats.CALNEVIO, format, String.Empty, String.Empty)
                form.Show()
                ' For the CALNEVIO data file format, entry 0, the extension is the laboratory
                ' code. So isolates becomes isolates.LAB, and the folder is the data path, not the
                ' output path.
                form.cmbFileFormats.SelectedIndex = 0
                form.txtFileName.Text = "isolates"
                form.cmdOK.PerformClick()
                form.RetrieveFormOptions(path, name, format, accepted)
            End Using
            Assert.True(accepted)
            Assert.Equal("isolates.LAB", name)
            Assert.Equal(DataFileFormats.CALNEVIO, format)
            Assert.Equal(IO.Path.GetFullPath(folder), IO.Path.GetFullPath(path))
        Finally
            Globals.s_applicationDataPathCurrent = oldDataPath
            Globals.Laboratory.LaboratoryCode = oldLaboratoryCode
            IO.Directory.Delete(folder, True)
        End Try
    End Sub
End Class
