' Ensures a DBF file is opened under a short 8.3-style name by copying any other file into the
' temporary folder under a generated name. Each mapping is recorded in MainModule.g_TempFiles as
' original full path to temp full path. CreateDbfFileMapping creates a mapping, UnmapFile moves
' the edited copy back over the original, and RevertToOriginal discards the copy. The Find methods
' search the map in either direction, and the cleanup methods delete temp files and drop their
' entries. Paths are joined by plain concatenation, so every directory value must end with a
' backslash.
Namespace CALNEVIO
Friend Class FileHelper

    ''' <summary>
    ''' FileName is a Structure passed ByVal, so callers must use the returned value because their
    ''' own argument is left unchanged.
    ''' </summary>
    Public Shared Function CreateDbfFileMapping(ByVal fileInfo As FileName, ByVal Optional generateNameMapOnly As Boolean = False) As FileName
        Dim acceptedDbfFileName As New System.Text.RegularExpressions.Regex("^[A-Za-z0-9]+\.\w{3}$")
        ' A name like "DATA01.DBF" (10 characters) is used unmapped. "my data.dbf" fails on the
        ' space, and "LONGNAME123.dbf" fails on its 15 characters.
        If fileInfo.FileName.ToLower.EndsWith(".dbf") AndAlso fileInfo.FileName.Length <= 12 AndAlso acceptedDbfFileName.IsMatch(fileInfo.FileName) Then
            'DBF is good, just use it unmapped
            fileInfo.DisplayName = fileInfo.FileName
            fileInfo.DisplayPath = fileInfo.FilePath
            Return fileInfo
        End If

        ' The original full path becomes the map key, so it is captured before FilePath and
        ' FileName are overwritten.
        Dim originalFullPath As String = String.Format("{0}{1}", fileInfo.FilePath, fileInfo.FileName)

        'Add to dictionary of mapped files
        fileInfo.DisplayName = fileInfo.FileName
        fileInfo.DisplayPath = fileInfo.FilePath

        If Not MainModule.g_TempFiles.ContainsKey(originalFullPath) Then
            'map names
            Dim guid As String = System.Guid.NewGuid.ToString()
            ' Keeps the GUID's last 8 characters, so a GUID ending in 1a2b3c4d gives
            ' "1a2b3c4d.dbf", which itself passes the short-name test.
            guid = String.Format("{0}.dbf", guid.Substring(guid.Length - 8))
            Dim tempFullName As String = String.Format("{0}{1}", MainModule.g_TemporaryFilesPath, guid)

            MainModule.g_TempFiles.Add(originalFullPath, tempFullName)
            'set new RO to new Path/File
            fileInfo.FilePath = MainModule.g_TemporaryFilesPath
            fileInfo.FileName = guid
        Else
            ' A recorded mapping is reused, so an original keeps the same temp name for as long as
            ' its entry remains.
            Dim tempFullName As String = MainModule.g_TempFiles(originalFullPath)
            'Need to update this in case the user has refreshed by altering the RO
            fileInfo.FilePath = String.Format("{0}\", System.IO.Path.GetDirectoryName(tempFullName))
            fileInfo.FileName = System.IO.Path.GetFileName(tempFullName)
        End If

        ' Skipping the copy when the temp file exists keeps edits already made to it. With
        ' generateNameMapOnly True, names are mapped but no file is copied.
        If Not System.IO.File.Exists(fileInfo.FilePath & fileInfo.FileName) AndAlso Not generateNameMapOnly Then
            'now Copy File to Temp
            System.IO.File.Copy(originalFullPath, fileInfo.FilePath & fileInfo.FileName)

        End If
        Return fileInfo
    End Function

    ''' <summary>
    ''' A FileName that is not mapped comes back unchanged. Otherwise the temp copy replaces the
    ''' original, and the result points at the original.
    ''' </summary>
    Public Shared Function UnmapFile(ByVal fileInfo As FileName) As FileName
        If fileInfo.FilePath = fileInfo.DisplayPath AndAlso fileInfo.FileName = fileInfo.DisplayName Then Return fileInfo

        Dim tempFilePath As String = System.IO.Path.GetFullPath(String.Format("{0}{1}", fileInfo.FilePath, fileInfo.FileName))
        Dim unversionFilePath As String = System.IO.Path.GetFullPath(String.Format("{0}{1}", fileInfo.DisplayPath, fileInfo.DisplayName))

        If System.IO.File.Exists(tempFilePath) Then
            ' The original is deleted first because File.Move fails when the destination already
            ' exists.
            If System.IO.File.Exists(unversionFilePath) Then
                System.IO.File.Delete(unversionFilePath)
            End If
            ' The g_TempFiles entry stays, so a later CreateDbfFileMapping of this original reuses
            ' the temp name and, finding no temp file, copies afresh.
            System.IO.File.Move(tempFilePath, unversionFilePath)
            fileInfo.FilePath = fileInfo.DisplayPath
            fileInfo.FileName = fileInfo.DisplayName
            Return fileInfo
        Else
            Throw New System.IO.FileNotFoundException(tempFilePath)
        End If
    End Function

    ' Delete the temp file and reset the FileName information to its original
    Public Shared Function RevertToOriginal(ByVal fileInfo As FileName) As FileName
        If fileInfo.FilePath = fileInfo.DisplayPath AndAlso fileInfo.FileName = fileInfo.DisplayName Then Return fileInfo

        Dim tempFilePath As String = System.IO.Path.GetFullPath(String.Format("{0}{1}", fileInfo.FilePath, fileInfo.FileName))

        ' Any edits in the temp copy are lost, and the g_TempFiles entry is kept.
        If System.IO.File.Exists(tempFilePath) Then System.IO.File.Delete(tempFilePath)
        fileInfo.FilePath = fileInfo.DisplayPath
        fileInfo.FileName = fileInfo.DisplayName
        Return fileInfo
    End Function

    Public Shared Function FindOriginalFileName(ByVal filePath As String, ByVal fileName As String) As String
        Dim originalFullPath As String = FindOriginalFullPath(filePath, fileName)
        If originalFullPath Is Nothing Then
            Return fileName
        End If

        Return System.IO.Path.GetFileName(originalFullPath)
    End Function

    Public Shared Function FindOriginalDirectory(ByVal filePath As String, ByVal fileName As String) As String
        Dim originalFullPath As String = FindOriginalFullPath(filePath, fileName)
        If originalFullPath Is Nothing Then
            Return filePath
        End If

        ' Adds back the trailing backslash that GetDirectoryName drops, to match the FilePath
        ' convention.
        Return String.Format("{0}\", System.IO.Path.GetDirectoryName(originalFullPath))
    End Function

    Public Shared Function FindOriginalFullPath(ByVal filePath As String, ByVal fileName As String) As String
        ' Finds the entry whose value equals filePath & fileName. When nothing matches,
        ' FirstOrDefault gives an empty pair whose Key is Nothing, which both callers above test
        ' for.
        Return MainModule.g_TempFiles.FirstOrDefault(Function(kvp As KeyValuePair(Of String, String)) kvp.Value = String.Format("{0}{1}", filePath, fileName)).Key
    End Function

    Public Shared Function FindExistingMapping(ByVal originalPath As String, ByVal originalName As String) As String
        Dim fullPath As String = String.Format("{0}{1}", originalPath, originalName)

        If MainModule.g_TempFiles.ContainsKey(fullPath) Then
            Return MainModule.g_TempFiles.Item(fullPath)
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Sub CleanUpTemporaryAnalysisFiles()
        ' ToList takes a snapshot because RemoveTempFile removes entries, and changing the live
        ' map would break the enumeration.
        For Each tempFile As KeyValuePair(Of String, String) In MainModule.g_TempFiles.ToList()
            Try
                ' Errors are swallowed for each file so that one failure does not stop the rest.
                RemoveTempFile(tempFile.Key)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Shared Sub RemoveTempFile(ByVal fullOriginalFilePath As String)
        If Not MainModule.g_TempFiles.ContainsKey(fullOriginalFilePath) Then Return

        Dim tempFilePath As String = MainModule.g_TempFiles.Item(fullOriginalFilePath)
        ' Deleting before Remove means a delete that throws keeps the entry for a later attempt.
        System.IO.File.Delete(tempFilePath)
        MainModule.g_TempFiles.Remove(fullOriginalFilePath)
    End Sub

End Class
End Namespace
