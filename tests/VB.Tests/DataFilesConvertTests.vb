Imports CALNEVIO

' frmDataFilesConvert, "Encrypt patient information" (index 0): the copy of a dBASE data file has its patient
' identifiers hashed to the length asked and the names blanked; the other fields stay as they were.
Public Class DataFilesConvertTests

    ' A dBASE III file with the fields PATIENT_ID (C 10), LAST_NAME (C 8), ORGANISM (C 3) and the given records.
    Private Shared Sub WriteDbf(ByVal file As String, ByVal records()() As String)
        ' Record length is 1 + 10 + 8 + 3 = 22: a flag byte, then the three fields in this order.
        Dim names() As String = {"PATIENT_ID", "LAST_NAME", "ORGANISM"}
        Dim lengths() As Integer = {10, 8, 3}
        Using stream As New IO.FileStream(file, IO.FileMode.Create), writer As New IO.BinaryWriter(stream)
            ' Version byte 3 (dBASE III), then three bytes in the header's last-update slot.
            writer.Write(CByte(3)) : writer.Write(New Byte() {124, 1, 1})
            ' BinaryWriter writes the Integer record count as four little-endian bytes.
            writer.Write(records.Length)
            ' Header length 32 + 32 × 3 + 1 = 129, so the first record's flag is at byte 129 and
            ' its data at 130.
            writer.Write(CUShort(32 + 32 * names.Length + 1))
            writer.Write(CUShort(1 + lengths.Sum()))
            ' Twenty reserved bytes complete the 32-byte header: 1 + 3 + 4 + 2 + 2 + 20.
            writer.Write(New Byte(19) {})
            For i As Integer = 0 To names.Length - 1
                ' Each 32-byte descriptor holds the name from byte 0, the type at 11 and the
                ' length at 16; the other bytes stay zero.
                Dim descriptor(31) As Byte
                Text.Encoding.ASCII.GetBytes(names(i), 0, names(i).Length, descriptor, 0)
                descriptor(11) = AscW("C"c)
                descriptor(16) = CByte(lengths(i))
                writer.Write(descriptor)
            Next
            ' 0x0D ends the descriptors; it is the + 1 in the header length.
            writer.Write(CByte(&HD))
            For Each record() As String In records
                ' A space flag marks the record as not deleted.
                writer.Write(CByte(AscW(" "c)))
                For i As Integer = 0 To names.Length - 1
                    ' Each value is padded with spaces to its field's width, so every record is
                    ' exactly 22 bytes.
                    writer.Write(Text.Encoding.ASCII.GetBytes(record(i).PadRight(lengths(i))))
                Next
            Next
            ' 0x1A marks the end of the file.
            writer.Write(CByte(&H1A))
        End Using
    End Sub

    <Fact>
    Public Sub Convert_HashesThePatientIdToTheIdentifierLengthAndBlanksTheName()
        ' A new folder per run, ending in a separator, so file names can be appended with &.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "vbconvert_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        Try
            Globals.Laboratory = New LaboratoryInfo()
            WriteDbf(folder & "lab.dbf", {New String() {"P1234", "SMITH", "eco"}, New String() {"P9876", "JONES", "sau"}})
            Dim dialog As Form
            Using form As New frmDataFilesConvert()
                form.LoadConvertDataFile(0)
                form.Show()
                form.txtFileNameAndPath(0).Text = folder & "lab.dbf"
                form.txtFileNameAndPath(1).Text = folder & "$lab.dbf"
                form.txtIdentifierLength.Text = "6"
                form.txtSecretWord.Text = "word"
                ' The window the conversion opens is closed unanswered; the test only needs one to
                ' have appeared.
                dialog = AnswerNextWindow(Sub(f) f.Close(), Sub() form.cmdConvertDataFile.PerformClick())
            End Using
            Assert.NotNull(dialog)
            Dim data() As Byte = IO.File.ReadAllBytes(folder & "$lab.dbf")
            ' The first record's data starts at 130 (129 + the flag); the second's at 130 + 22 =
            ' 152. Each read spans the 21 field bytes.
            Dim first As String = Text.Encoding.ASCII.GetString(data, 130, 21)
            Dim second As String = Text.Encoding.ASCII.GetString(data, 152, 21)
            ' Characters 0 to 9 are PATIENT_ID, 10 to 17 LAST_NAME and 18 to 20 ORGANISM; the
            ' padding is trimmed off.
            Dim hashed As String = first.Substring(0, 10).Trim()
            Assert.Equal(6, hashed.Length)
            Assert.NotEqual("P1234", hashed)
            ' The two different patient IDs must not hash to the same value.
            Assert.NotEqual(hashed, second.Substring(0, 10).Trim())
            Assert.Equal(String.Empty, first.Substring(10, 8).Trim())
            Assert.Equal("eco", first.Substring(18, 3))
            Assert.Equal("sau", second.Substring(18, 3))
        Finally
            ' Runs even when an assertion fails, so the temporary folder and both files go.
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    ' The same file given as the data file and the new file: the conversion is refused before the new file is
    ' replaced, so the data file stays as it was (each question is answered Yes, each message closed).
    <Fact>
    Public Sub Convert_ToTheSameFile_IsRefusedAndKeepsTheDataFile()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "vbconvert_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        Try
            Globals.Laboratory = New LaboratoryInfo()
            WriteDbf(folder & "lab.dbf", {New String() {"P1234", "SMITH", "eco"}})
            Dim original() As Byte = IO.File.ReadAllBytes(folder & "lab.dbf")
            Using form As New frmDataFilesConvert()
                form.LoadConvertDataFile(0)
                form.Show()
                form.txtFileNameAndPath(0).Text = folder & "lab.dbf"
                form.txtFileNameAndPath(1).Text = folder & "lab.dbf"
                ' Unlike AnswerNextWindow, this timer never stops: it presses Yes on every new
                ' window that has one and closes every other, so a series of questions and
                ' messages all get answered.
                Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
                Using timer As New Timer()
                    timer.Interval = 50
                    AddHandler timer.Tick, Sub()
                                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                   If Not before.Contains(f) AndAlso f.Visible Then
                                                       ' The "&" is removed so a button whose text is
                                                       ' "&Yes", with an access key, still matches.
                                                       Dim yes As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                                       If yes IsNot Nothing Then yes.PerformClick() Else f.Close()
                                                   End If
                                               Next
                                           End Sub
                    timer.Start()
                    form.cmdConvertDataFile.PerformClick()
                End Using
            End Using
            Assert.True(IO.File.Exists(folder & "lab.dbf"))
            ' Byte-for-byte equality shows the data file was neither replaced nor changed.
            Assert.Equal(original, IO.File.ReadAllBytes(folder & "lab.dbf"))
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub LeavingTheDosFileName_NamesTheNewFileWithAWInPlaceOfItsFirstLetter()
        ' GetTempPath ends with a separator, so the file name is appended directly.
        Dim folder As String = IO.Path.GetTempPath()
        Using form As New frmDataFilesConvert()
            form.LoadConvertDataFile(1)
            form.Show()
            form.txtFileNameAndPath(0).Text = folder & "A1234.LAB"
            ' OnLeave is Protected, so it is called through reflection to run the box's Leave
            ' handling without moving focus.
            GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.txtFileNameAndPath(0), {EventArgs.Empty})
            ' Worked: "A1234.LAB" gives "w1234.lab" in the same folder, and the whole expected
            ' path is lower case.
            Assert.Equal(LCase(IO.Path.GetFullPath(folder)) & "w1234.lab", form.txtFileNameAndPath(1).Text)
            Assert.True(form.cmdConvertDataFile.Enabled)
        End Using
    End Sub
End Class
