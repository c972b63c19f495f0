Namespace CALNEVIO
''' <summary>
''' The data-file routines of the old VB program that frmDataFilesConvert calls and that no C# class
''' holds: written from their callers (frmDataFilesConvert, and the VB twins that stay out:
''' frmDataFilesCombine, frmCompareFieldDefinitions, MDICalnevio, MainModule).
''' </summary>
Friend Module VBFormsDataFileRoutines
    ''' <summary>
    ''' The old start chose the ADO or the DAO routines with this flag and never set it: the DAO ones run.
    ''' </summary>
    Friend g_UseADO As Boolean

    ''' <summary>
    ''' The name of the protected copy of a data file: the name with a dollar sign before it
    ''' ("a1234.dbf" gives "$a1234.dbf").
    ''' </summary>
    Friend Function AddDollarSign(ByVal FileName As String) As String
        Return "$" & FileName
    End Function

    ''' <summary>
    ''' Makes TheNewFields big enough to hold all the data fields of TheFields and copies them into it.
    ''' </summary>
    Friend Sub AdjustNumberOfFields(ByVal TheFields() As DataField, ByRef TheNewFields() As DataField)
        ReDim TheNewFields(UBound(TheFields))
        For i As Integer = 0 To UBound(TheFields)
            TheNewFields(i) = TheFields(i)
        Next
    End Sub

    ''' <summary>
    ''' Makes the data file FilePath &amp; FileName with the fields TheFields(1 To ..) as text fields of their
    ''' lengths, in one table named after the file; an existing file is replaced, asked first when
    ''' PromptOverwrite; False when the user keeps it. As CreateAccessFile, the database is the DAO
    ''' stand-in's (no dBASE writer is to be had here).
    ''' </summary>
    Friend Function CreateDatabaseFile(ByVal FilePath As String, ByVal FileName As String, ByVal FileFormat As String, ByVal TheFields() As DataField, ByVal PromptOverwrite As Boolean) As Boolean
        If IO.File.Exists(FilePath & FileName) AndAlso Not TorroTec.FileHelper.ReplaceFile(FilePath, FileName, PromptOverwrite) Then Return False
        Dim db As DAO.Database = myDAODBEngine_definst.Workspaces(0).CreateDatabase(FilePath & FileName, String.Empty)
        AppendTextTable(db, IO.Path.GetFileNameWithoutExtension(FileName), TheFields)
        db.Close()
        Return True
    End Function

    ''' <summary>
    ''' Opens the data file FilePath &amp; FileName made by CreateDatabaseFile and its table; False when it has none.
    ''' </summary>
    Friend Function OpenDatabaseFile(ByRef TheDatabase As DAO.Database, ByRef TheRecordset As DAO.Recordset, ByVal FileUse As Integer, ByVal FilePath As String, ByVal FileName As String, ByVal FileFormat As String, ByVal IsReadOnly As Boolean) As Boolean
        TheDatabase = myDAODBEngine_definst.OpenDatabase(FilePath & FileName)
        Try
            TheRecordset = TheDatabase.OpenRecordset(IO.Path.GetFileNameWithoutExtension(FileName), DAO.RecordsetTypeEnum.dbOpenDynaset)
        Catch ex As ArgumentException
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Readies a line of a CALNEVIO for DOS data file: the first line sets the record layout (1: the
    ''' laboratory's data fields one after the other, each as wide as its length), and the line is
    ''' padded to the width of that layout.
    ''' </summary>
    Friend Sub UpdateAsciiRecord(ByRef Record As String, ByRef DataFileType As Integer)
        If DataFileType = 0 Then DataFileType = 1
        Dim width As Integer = 0
        For i As Integer = 1 To UBound(s_labDataFields)
            width += s_labDataFields(i).dbLength
        Next
        Record = Record.PadRight(width)
    End Sub

    ''' <summary>
    ''' Fills the new record of TheRecordset from a line readied by UpdateAsciiRecord: each laboratory
    ''' data field from its place in the line, without its padding; blank values stay empty.
    ''' </summary>
    Friend Sub ConvertOldDataStructure(ByVal TheRecordset As DAO.Recordset, ByVal Record As String, ByVal DataFileType As Integer)
        Dim position As Integer = 1
        For i As Integer = 1 To UBound(s_labDataFields)
            Dim value As String = Trim(Mid(Record, position, s_labDataFields(i).dbLength))
            position += s_labDataFields(i).dbLength
            If value <> String.Empty Then TheRecordset.Fields(s_labDataFields(i).dbName).Value = value
        Next
    End Sub

    ''' <summary>
    ''' Writes a copy of the dBASE data file OldPath &amp; OldName to NewPath &amp; NewName with the patient
    ''' information protected as the laboratory sets it: its encrypted fields (patient and specimen
    ''' numbers) hashed with the secret word to at most IdentifierLength characters, its deleted fields
    ''' (names) blanked. With ShowProgress the window stays responsive every 100 records.
    ''' </summary>
    Friend Function HashDataFile(ByVal OldPath As String, ByVal OldName As String, ByVal NewPath As String, ByVal NewName As String, ByVal ShowProgress As Boolean, ByVal IdentifierLength As Integer, ByVal SecretWord As String, ByVal TheForm As System.Windows.Forms.Form) As Boolean
        Dim settings As LaboratoryInfo.EncryptionSettingsContainer = Globals.Laboratory.EncryptionSettings
        Dim latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)
        IO.File.Copy(OldPath & OldName, NewPath & NewName, True)
        Using file As New IO.FileStream(NewPath & NewName, IO.FileMode.Open, IO.FileAccess.ReadWrite)
            Dim header(31) As Byte
            file.Read(header, 0, 32)
            Dim recordCount As Integer = BitConverter.ToInt32(header, 4)
            Dim headerLength As Integer = BitConverter.ToUInt16(header, 8)
            Dim recordLength As Integer = BitConverter.ToUInt16(header, 10)
            ' The field descriptors (32 bytes each, up to the 0x0D mark): name, length, and offset in the record.
            Dim names As New List(Of String), offsets As New List(Of Integer), lengths As New List(Of Integer)
            Dim offset As Integer = 1
            Dim descriptor(31) As Byte
            Do While file.Position + 32 <= headerLength
                file.Read(descriptor, 0, 32)
                If descriptor(0) = &HD Then Exit Do
                names.Add(latin1.GetString(descriptor, 0, 11).TrimEnd(Chr(0), " "c).ToUpperInvariant())
                offsets.Add(offset)
                lengths.Add(descriptor(16))
                offset += descriptor(16)
            Loop
            Dim record(recordLength - 1) As Byte
            For r As Integer = 0 To recordCount - 1
                file.Position = headerLength + CLng(r) * recordLength
                file.Read(record, 0, recordLength)
                For f As Integer = 0 To names.Count - 1
                    Dim value As String = Nothing
                    If settings.EncryptedFields.Contains(names(f)) Then
                        value = modDatabaseTools.HashString(latin1.GetString(record, offsets(f), lengths(f)).Trim(), Math.Min(lengths(f), IdentifierLength), 0, SecretWord, settings.IncludeUnderscoresInProtectedValue, settings.HexadecimalProtectedValue)
                    ElseIf settings.DeletedFields.Contains(names(f)) Then
                        value = String.Empty
                    End If
                    If value IsNot Nothing Then latin1.GetBytes(value.PadRight(lengths(f)), 0, lengths(f), record, offsets(f))
                Next
                file.Position = headerLength + CLng(r) * recordLength
                file.Write(record, 0, recordLength)
                If ShowProgress AndAlso r Mod 100 = 99 Then System.Windows.Forms.Application.DoEvents()
            Next
        End Using
        Return True
    End Function

    ''' <summary>
    ''' The ADO form of HashDataFile (the old start chose it by g_UseADO): the same copy.
    ''' </summary>
    Friend Function HashDataFileADO(ByVal OldPath As String, ByVal OldName As String, ByVal NewPath As String, ByVal NewName As String, ByVal ShowProgress As Boolean, ByVal IdentifierLength As Integer, ByVal SecretWord As String, ByVal TheForm As System.Windows.Forms.Form) As Boolean
        Return HashDataFile(OldPath, OldName, NewPath, NewName, ShowProgress, IdentifierLength, SecretWord, TheForm)
    End Function
End Module
End Namespace
