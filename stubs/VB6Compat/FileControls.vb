' Stand-in for the VB6 file controls of Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library, not on
' Mono/Linux): FileListBox (the files of Path that fit Pattern), DirListBox (the folders above and below Path) and
' DriveListBox (the drives). Change events are raised only when the value changes; a missing folder fails as VB6's
' "Path not found", a file name not in the list as "File not found". Only the members the forms call.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Class FileListBox
        Inherits ListBox

        Private m_Path As String = Directory.GetCurrentDirectory()
        Private m_Pattern As String = "*.*"

        Public Event PathChange As EventHandler
        Public Event PatternChange As EventHandler

        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                If Not Directory.Exists(value) Then Throw New DirectoryNotFoundException("Path not found: " & value)
                If value = m_Path Then Return
                m_Path = value
                ReadFiles()
                RaiseEvent PathChange(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>One or more wildcards, separated by ";".</summary>
        Public Property Pattern() As String
            Get
                Return m_Pattern
            End Get
            Set(ByVal value As String)
                If value = m_Pattern Then Return
                m_Pattern = value
                ReadFiles()
                RaiseEvent PatternChange(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The selected file. Setting a wildcard sets Pattern; a name with a folder sets Path too.</summary>
        Public Property FileName() As String
            Get
                Return If(SelectedIndex < 0, String.Empty, CStr(Items(SelectedIndex)))
            End Get
            Set(ByVal value As String)
                If value.IndexOfAny({"*"c, "?"c}) >= 0 Then
                    Pattern = value
                    Return
                End If
                Dim folder As String = System.IO.Path.GetDirectoryName(value)
                If Not String.IsNullOrEmpty(folder) Then Path = folder
                Dim name As String = System.IO.Path.GetFileName(value)
                For i As Integer = 0 To Items.Count - 1
                    If String.Equals(CStr(Items(i)), name, StringComparison.OrdinalIgnoreCase) Then
                        SelectedIndex = i
                        Return
                    End If
                Next
                Throw New FileNotFoundException("File not found: " & name, name)
            End Set
        End Property

        Private Sub ReadFiles()
            Items.Clear()
            If Directory.Exists(m_Path) Then
                Dim names As New SortedSet(Of String)(StringComparer.OrdinalIgnoreCase)
                For Each wildcard As String In m_Pattern.Split(";"c)
                    For Each file As String In Directory.GetFiles(m_Path, wildcard.Trim())
                        names.Add(System.IO.Path.GetFileName(file))
                    Next
                Next
                For Each name As String In names
                    Items.Add(name)
                Next
            End If
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If Items.Count = 0 Then ReadFiles()
        End Sub
    End Class

    Public Class DirListBox
        Inherits ListBox

        Private m_Path As String = Directory.GetCurrentDirectory()
        ' The full path of each line: the folders from the root down to Path, then the folders in Path.
        Private ReadOnly m_Lines As New List(Of String)
        Private m_NumAbove As Integer

        Public Event Change As EventHandler

        ''' <summary>A bare drive ("C:", or "/" here) keeps the current folder when Path is already on that drive.</summary>
        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                If value = DriveOf(m_Path) Then Return
                If Not Directory.Exists(value) Then Throw New DirectoryNotFoundException("Path not found: " & value)
                value = System.IO.Path.GetFullPath(value)
                If value.Length > System.IO.Path.GetPathRoot(value).Length Then value = value.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                If value = m_Path AndAlso m_Lines.Count > 0 Then Return
                m_Path = value
                FillLines()
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Index -1 is Path, -2 the folder above it, ...; 0, 1, ... the folders in Path.</summary>
        Public ReadOnly Property DirList(ByVal Index As Integer) As String
            Get
                If m_Lines.Count = 0 Then FillLines()
                Return m_Lines(Index + m_NumAbove)
            End Get
        End Property

        Public ReadOnly Property DirListIndex() As Integer
            Get
                If SelectedIndex < 0 Then Return -1
                Return SelectedIndex - m_NumAbove
            End Get
        End Property

        Friend Shared Function DriveOf(ByVal folder As String) As String
            Dim root As String = System.IO.Path.GetPathRoot(folder)
            Return If(root.Length > 1, root.TrimEnd(System.IO.Path.DirectorySeparatorChar), root)
        End Function

        Private Sub FillLines()
            m_Lines.Clear()
            Dim folder As DirectoryInfo = New DirectoryInfo(m_Path)
            While folder IsNot Nothing
                m_Lines.Insert(0, folder.FullName)
                folder = folder.Parent
            End While
            m_NumAbove = m_Lines.Count
            Dim below As String() = Directory.GetDirectories(m_Path)
            Array.Sort(below, StringComparer.OrdinalIgnoreCase)
            m_Lines.AddRange(below)
            BeginUpdate()
            Items.Clear()
            For i As Integer = 0 To m_Lines.Count - 1
                Dim name As String = If(i = 0, m_Lines(i), System.IO.Path.GetFileName(m_Lines(i)))
                Items.Add(New String(" "c, 2 * Math.Min(i, m_NumAbove)) & name)
            Next
            SelectedIndex = m_NumAbove - 1
            EndUpdate()
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If m_Lines.Count = 0 Then FillLines()
        End Sub

        ''' <summary>As in VB6, a double click opens the folder.</summary>
        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If SelectedIndex >= 0 AndAlso m_Lines(SelectedIndex) <> m_Path Then
                m_Path = m_Lines(SelectedIndex)
                FillLines()
                RaiseEvent Change(Me, EventArgs.Empty)
            End If
        End Sub
    End Class

    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            For Each drive As String In Environment.GetLogicalDrives()
                Items.Add(DirListBox.DriveOf(drive))
            Next
        End Sub

        ''' <summary>The selected drive; setting a path selects its drive.</summary>
        Public Property Drive() As String
            Get
                Return If(SelectedIndex < 0, String.Empty, CStr(Items(SelectedIndex)))
            End Get
            Set(ByVal value As String)
                Dim name As String = DirListBox.DriveOf(value)
                Dim i As Integer = Items.IndexOf(name)
                If i < 0 Then i = Items.Add(name)
                SelectedIndex = i
            End Set
        End Property
    End Class

End Namespace
