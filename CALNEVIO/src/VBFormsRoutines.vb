Namespace CALNEVIO
''' <summary>
''' The routines of the old VB program that its forms call and that no C# class holds under these
''' names (MainModule, which declared or expected them, is replaced by the C# Globals and CALNEVIO_Main).
''' </summary>
Friend Module VBFormsRoutines
    ''' <summary>
    ''' SaTScan cluster detection is always on: the old start set this to True, and the C# program
    ''' offers it without a switch.
    ''' </summary>
    Friend g_SaTScan As Boolean = True

    ''' <summary>
    ''' Translates an English phrase of the screens: the program's resource of the same words
    ''' ("Resistance profile" -> ResistanceProfile) in the current language, else the phrase itself.
    ''' </summary>
    Friend Function ivDictTranslate(ByVal EnglishText As String) As String
        Dim key As String = String.Concat(EnglishText.Split(" "c).Select(Function(w) If(w.Length > 0, Char.ToUpperInvariant(w(0)) & w.Substring(1), w)))
        key = New String(key.Where(Function(c) Char.IsLetterOrDigit(c)).ToArray())
        Dim translated As String = Nothing
        If key.Length > 0 Then translated = TorroTec.TorroTec_Resources.Resources.ResourceManager.GetString(key, TorroTec.TorroTec_Resources.Resources.Culture)
        Return If(String.IsNullOrEmpty(translated), EnglishText, translated)
    End Function

    ''' <summary>
    ''' Translates the English description of a data field.
    ''' </summary>
    Friend Function ivFieldDictTranslate(ByVal EnglishDescription As String) As String
        Return DynamicTranslator.DataField(EnglishDescription)
    End Function

    ''' <summary>
    ''' Translates the English name of an organism.
    ''' </summary>
    Friend Function ivOrganismDictTranslate(ByVal EnglishName As String) As String
        Return DynamicTranslator.Organism(EnglishName)
    End Function

    ''' <summary>
    ''' Reports a run-time error of a routine; with AskCancel the user may cancel, which IfUserCancel returns.
    ''' </summary>
    Friend Sub errMsg(ByVal TheError As ErrObject, ByVal SubName As String, ByVal ModuleName As String, Optional ByVal AskCancel As Boolean = False, Optional ByRef IfUserCancel As Boolean = False)
        Dim text As String = ModuleName & "." & SubName & ": " & TheError.Number & " " & TheError.Description
        If AskCancel Then
            IfUserCancel = (MsgBox(text, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical) = MsgBoxResult.Cancel)
        Else
            MsgBox(text, MsgBoxStyle.Critical)
        End If
    End Sub
    ''' <summary>
    ''' Session work files of the old start (MainModule), named from the session's key as C# Globals names its own.
    ''' </summary>
    Friend ReadOnly Property g_TempFileCalnevioSession() As String
        Get
            Return String.Format("{0}_CALNEVIO.mdb", Globals.SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileTranslationsSession() As String
        Get
            Return String.Format("{0}_Translations.mdb", Globals.SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileTranslationDictionarySession() As String
        Get
            Return String.Format("{0}_TranslationDictionary.txt", Globals.SessionKey)
        End Get
    End Property

    Private p_myDAODBEngine_definst As DAO.DBEngine
    ''' <summary>
    ''' The DAO engine the forms open their work databases with, made on first use.
    ''' </summary>
    Friend ReadOnly Property myDAODBEngine_definst() As DAO.DBEngine
        Get
            If p_myDAODBEngine_definst Is Nothing Then p_myDAODBEngine_definst = New DAO.DBEngineClass()
            Return p_myDAODBEngine_definst
        End Get
    End Property

    ''' <summary>
    ''' Asks whether to save the changes of the screen titled Caption: Yes, No or Cancel.
    ''' </summary>
    Friend Function querySave(ByVal Caption As String) As MsgBoxResult
        Return MsgBox(TorroTec.TorroTec_Resources.Resources.DoYouWantToSaveTheChanges, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Caption)
    End Function

    ''' <summary>
    ''' Makes the empty Access work file FilePath &amp; FileName that DAO then opens (an existing one is
    ''' replaced, asked first when PromptOverwrite); False when the user keeps the existing file. The DAO
    ''' stand-in holds the work database in memory under that name: no Access file can be written here
    ''' (TorroTec's empty Access template is not shipped).
    ''' </summary>
    Friend Function CreateAccessFile(ByVal FilePath As String, ByVal FileName As String, ByVal PromptOverwrite As Boolean) As Boolean
        If IO.File.Exists(FilePath & FileName) AndAlso Not TorroTec.FileHelper.ReplaceFile(FilePath, FileName, PromptOverwrite) Then Return False
        myDAODBEngine_definst.Workspaces(0).CreateDatabase(FilePath & FileName, String.Empty)
        Return True
    End Function

    ''' <summary>
    ''' Copies the records of a DAO recordset into a new DataTable (columns by field name and type),
    ''' for a DataGridView to edit; the recordset is left on its first record.
    ''' </summary>
    Friend Function ConvertDAORStoDataTable(ByVal TheRecordset As DAO.Recordset) As DataTable
        Dim table As New DataTable(TheRecordset.Name)
        For i As Integer = 0 To TheRecordset.Fields.Count - 1
            table.Columns.Add(TheRecordset.Fields(i).Name, DaoClrType(TheRecordset.Fields(i).Type))
        Next
        If TheRecordset.RecordCount = 0 Then Return table
        TheRecordset.MoveFirst()
        Do Until TheRecordset.EOF
            Dim row As DataRow = table.NewRow()
            For i As Integer = 0 To TheRecordset.Fields.Count - 1
                row(i) = TheRecordset.Fields(i).Value
            Next
            table.Rows.Add(row)
            TheRecordset.MoveNext()
        Loop
        TheRecordset.MoveFirst()
        Return table
    End Function

    ''' <summary>
    ''' Writes the rows of an edited DataTable back into the recordset it came from, in order: the
    ''' records present take the values of the rows at their positions, further rows are added.
    ''' </summary>
    Friend Sub ConvertDataTableToDAORS(ByVal TheTable As DataTable, ByVal TheRecordset As DAO.Recordset)
        Dim records As Integer = TheRecordset.RecordCount
        Dim position As Integer = 0
        If records > 0 Then TheRecordset.MoveFirst()
        For Each row As DataRow In TheTable.Rows
            If row.RowState = DataRowState.Deleted Then Continue For
            If position >= records Then TheRecordset.AddNew()
            For i As Integer = 0 To TheRecordset.Fields.Count - 1
                If TheTable.Columns.Contains(TheRecordset.Fields(i).Name) Then TheRecordset.Fields(i).Value = row(TheRecordset.Fields(i).Name)
            Next
            If position >= records Then TheRecordset.Update() Else TheRecordset.MoveNext()
            position += 1
        Next
        If TheRecordset.RecordCount > 0 Then TheRecordset.MoveFirst()
    End Sub

    ''' <summary>
    ''' Makes the work table of a grid screen: a table TheName with the text fields TheFields(1 To ..)
    ''' (name and length) in the session's work database, which starts empty, and opens it.
    ''' </summary>
    Friend Sub CreateGridRecordset(ByRef TheDatabase As DAO.Database, ByRef TheRecordset As DAO.Recordset, ByVal TheName As String, ByVal TheFields() As DataField)
        TheDatabase = myDAODBEngine_definst.Workspaces(0).CreateDatabase(Globals.TemporaryFilesPath & g_TempFileCalnevioSession, String.Empty)
        AppendTextTable(TheDatabase, TheName, TheFields)
        TheRecordset = TheDatabase.OpenRecordset(TheName, DAO.RecordsetTypeEnum.dbOpenDynaset)
    End Sub

    ''' <summary>Adds to TheDatabase a table TheName with the text fields TheFields(1 To ..) (name and length).</summary>
    Friend Sub AppendTextTable(ByVal TheDatabase As DAO.Database, ByVal TheName As String, ByVal TheFields() As DataField)
        Dim tbl As DAO.TableDef = TheDatabase.CreateTableDef(TheName)
        For i As Integer = 1 To UBound(TheFields)
            Dim fld As DAO.Field = tbl.CreateField(TheFields(i).dbName, DAO.DataTypeEnum.dbText, TheFields(i).dbLength)
            fld.AllowZeroLength = True
            tbl.Fields.Append(fld)
        Next
        TheDatabase.TableDefs.Append(tbl)
    End Sub

    ''' <summary>
    ''' Closes the work table of a grid screen and its database.
    ''' </summary>
    Friend Sub CloseGridRecordset(ByRef TheDatabase As DAO.Database, ByRef TheRecordset As DAO.Recordset)
        If TheRecordset IsNot Nothing Then TheRecordset.Close()
        If TheDatabase IsNot Nothing Then TheDatabase.Close()
        TheRecordset = Nothing
        TheDatabase = Nothing
    End Sub

    Private Function DaoClrType(ByVal TheType As Short) As System.Type
        Select Case TheType
            Case DAO.DataTypeEnum.dbBoolean : Return GetType(Boolean)
            Case DAO.DataTypeEnum.dbByte : Return GetType(Byte)
            Case DAO.DataTypeEnum.dbInteger : Return GetType(Short)
            Case DAO.DataTypeEnum.dbLong : Return GetType(Integer)
            Case DAO.DataTypeEnum.dbSingle : Return GetType(Single)
            Case DAO.DataTypeEnum.dbDouble : Return GetType(Double)
            Case DAO.DataTypeEnum.dbDate : Return GetType(Date)
            Case Else : Return GetType(String)
        End Select
    End Function
End Module
End Namespace
