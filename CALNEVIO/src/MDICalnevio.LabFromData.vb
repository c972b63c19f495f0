' Builds a new laboratory setup from a dBase data file that the user picks. Each field of the file
' becomes either an antibiotic entry appended to g_LabDrugs or a data field appended to
' g_LabDataFields. A data field gets its category, its human/animal/food filters and its code list
' from the file's own values, from the data dictionary or from built-in defaults. After the field
' pass it sets isolate-listing flags, locates the standard fields and loads drug details. It then
' sizes the panel arrays, takes the breakpoint reference from the first drug and reorders the
' drugs through a temporary Access table. Every exit, whether success, cancel or error, passes
' through the shared cleanup block, which closes the databases and deletes the temporary files.
Namespace CALNEVIO
Partial Friend Class MDICalnevio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the user cancels, when the file fails the format check or when any error
    ''' occurs. It returns True only after fields, drugs, panels and breakpoints have all been
    ''' rebuilt. Both global arrays grow from their current upper bound, so any entries they hold on
    ''' entry are kept.
    ''' </summary>
    Private Function CreateNewLabFromData() As Boolean
        Dim j, i As Integer
        Dim dbSource As DAO.Database = Nothing
        Dim tableSource As DAO.Recordset = Nothing
        Dim dbWKSP As DAO.Database = Nothing
        Dim DBaseFileType As String = String.Empty
        Dim FieldNameCode As String = String.Empty
        Dim FieldLength As Integer
        Dim FieldType As Integer
        Dim SortFields As Boolean
        Dim AntibioticFound As Boolean
        Dim Category As String = String.Empty
        Dim Human, Animal, Food As Boolean
        Dim col_Definitions As New Collection
        ' Starts empty and is filled by ReadDataFieldNames. col_Definitions maps an upper-case
        ' field name to a position in this array, and that position is read back through
        ' GetCollectionItem further down.
        Dim datafields(-1) As DataField
        Dim CodeList(-1) As DictionaryEntry
        Dim dfNum As Integer
        Dim CodeList_Default As New Collection
        Dim FPos As New CoreFieldPositions
        Dim DictCalnevioValues(-1) As CodeText
        Dim IsTextDict As Boolean
        Dim SortDataFile As String = String.Empty

        ' Only the starting folder is set here. GetDataEntryFile fills in the chosen path and file
        ' name through its arguments.
        Dim fileSourceName As New FileName(String.Empty, String.Empty, UsePath(g_ApplicationDataPathCurrent), String.Empty)
        On Error GoTo ErrorHandler

        ' Set first so that every early GoTo Exit_Function reports failure.
        CreateNewLabFromData = False

        ' A cancelled file dialog leaves without touching any global array.
        If Not GetDataEntryFile(fileSourceName.FilePath, fileSourceName.FileNameOnly) Then
            GoTo Exit_Function
        End If

        ' The mapped name is also what the cleanup block passes to FileHelper.RemoveTempFile, so
        ' that call must keep using this same variable.
        fileSourceName = FileHelper.CreateDbfFileMapping(fileSourceName, False)

        If modDatabaseTools.FileExists(fileSourceName.FilePath, fileSourceName.FileNameOnly, True, False) Then
            'Verify the file is a CALNEVIO database
            SortFields = modDatabaseTools.CheckValidDataFile(fileSourceName.FilePath, fileSourceName.FileNameOnly, DBaseFileType)
            ' Both conditions must hold: the structure check must succeed and the reported format
            ' must be dBase. SortFields is only used here, as the validity flag.
            If Not SortFields Or DBaseFileType <> DataFileFormats.DBASE Then
                MsgBox((fileSourceName.DisplayPath & fileSourceName.DisplayName & vbNewLine & vbNewLine & ivDictTranslate("This file does not have the CALNEVIO data structure.") & vbNewLine & ivDictTranslate("Please re-enter.")), MsgBoxStyle.Exclamation)
                GoTo Exit_Function
            End If

            'Open database recordset
            If Not modDatabaseTools.OpenDatabaseFile(dbSource, tableSource, 1, fileSourceName.FilePath, fileSourceName.FileNameOnly, DataFileFormats.DBASEIII, False) Then
                ' Under On Error GoTo, this exception is routed to ErrorHandler, which reports it
                ' and then runs the shared cleanup.
                Throw New System.Exception(ivDictTranslate("Unable to open data file."))
            End If
        End If

        'Read data dictionary for available data fields
        modDatabaseTools.ReadDataFieldNames(col_Definitions, datafields)

        'Get field information from datafile
        Dim Obj(0) As Object
        ' Fields are handled in the file's own column order, and that order also sets the initial
        ' order of g_LabDrugs before the sort near the end.
        With tableSource
            For j = 0 To .Fields.Count - 1
                'Get the name (and index in the collection) from the dictionary collection
                'If the field doesn't exist then identify it as an antibiotic (possibly)
                'Get the category from the dictionary collection
                AntibioticFound = False
                ' Upper-casing lets the Select Case below match regardless of the case used in the
                ' dBase header.
                FieldNameCode = UCase(.Fields(j).Name)
                FieldLength = .Fields(j).Size
                FieldType = .Fields(j).Type

                'The following variables are values that control which data filters are set on for a field.
                'Field defaults to shown on all tracking forms (human, animal, food)
                Human = True
                Animal = True
                Food = True

                'Assign a category and set filters as necessary for specific fields
                Select Case FieldNameCode
                    ' Category is not reset between fields, so the ANIM_TYPE and FOOD_TYPE cases,
                    ' which assign none, carry over the previous field's value.
                    Case "COUNTRY_A", "LABORATORY", "ORIGIN", "SPEC_CODE", "DATE_DATA", "ORG_TYPE"
                        Category = "HIDDEN"
                    Case "PATIENT_ID"
                        Category = "ORIGIN"
                    Case "FIRST_NAME", "LAST_NAME"
                        Category = "ORIGIN"
                        Animal = False
                        Food = False
                    Case "SEX", "AGE", "DATE_BIRTH"
                        Category = "ORIGIN"
                        Food = False
                    Case "PAT_TYPE"
                        Category = "ORIGIN"
                    Case "WARD", "WARD_TYPE"
                        Category = "LOCATION"
                    Case "INSTITUT", "DEPARTMENT"
                        Category = "LOCATION"
                        Animal = False
                        Food = False
                    Case "FOOD", "SPECIES", "MARKET_CAT"
                        Category = "ORIGIN"
                        Human = False
                    Case "ANIM_TYPE"
                        Human = False
                        Food = False
                    Case "FOOD_TYPE"
                        Human = False
                        Animal = False
                    Case "TYPE_ORIG"
                        Category = "ORIGIN"
                        Human = False
                    Case "STATE", "COUNTY", "CITY"
                        Category = "LOCATION"
                        Human = False
                    Case "SPEC_NUM", "SPEC_DATE", "SPEC_TYPE", "SPEC_REAS", "LOCAL_SPEC"
                        Category = "SPECIMEN"
                    Case "ORGANISM", "BETA_LACT", "ESBL", "MRSA", "VRE", "INDUC_CLI", "MRSA_SCRN", "LOCAL_ORG", "MECA_PCR", "PBP2A_AGGL", "CARBAPENEM"
                        Category = "MICROBIOLOGY"
                    Case "COMMENT"
                        Category = "OTHER"
                    Case Else
                        Category = "OTHER"
                        ' Only names outside every known list are tested as antibiotic columns. A
                        ' known name is never treated as a drug.
                        AntibioticFound = IsAntibioticField(FieldNameCode)
                End Select


                If AntibioticFound Then
                    ' Grows the array by one and fills the new top element. Entries are used from
                    ' index 1, as the later loops and g_LabDrugs(1) show.
                    ReDim Preserve g_LabDrugs(UBound(g_LabDrugs) + 1)
                    With g_LabDrugs(UBound(g_LabDrugs))
                        .DrugCodeComplete = FieldNameCode
                        ' The full code is read by position. For a code such as "ABC_GD30",
                        ' DrugCode is "ABC", character 5 ("G") goes to GetGuidelines, character 6
                        ' ("D") selects disk and the rest ("30") becomes DiskPotency.
                        .DrugCode = Left(.DrugCodeComplete, 3)
                        .DrugGuideline = GetGuidelines(Mid(.DrugCodeComplete, 5, 1))
                        ' A letter other than D, M or E leaves TestMethod at whatever value the
                        ' new element already holds.
                        Select Case Mid(.DrugCodeComplete, 6, 1)
                            Case "D" 'disks
                                .TestMethod = TestMethods.Disk
                                .DiskPotency = Mid(.DrugCodeComplete, 7)
                            Case "M" 'Microdilution
                                .TestMethod = TestMethods.Micro
                            Case "E" 'Etest
                                .TestMethod = TestMethods.SRI
                        End Select
                        ' Codes starting with X take their name from the full code with
                        ' underscores turned into spaces, so "XAB_GM" becomes "XAB GM".
                        If Left(.DrugCode, 1) = "X" Then 'user-defined antibiotic
                            .DrugNameEnglish = Replace(.DrugCodeComplete, "_", " ")
                            .DrugName = .DrugNameEnglish
                        End If
                    End With
                Else
                    'Load non-antibiotic fields into variable
                    g_NumLabDataFields_WithoutAbx = UBound(g_LabDataFields) + 1
                    ReDim Preserve g_LabDataFields(g_NumLabDataFields_WithoutAbx)
                    With g_LabDataFields(g_NumLabDataFields_WithoutAbx)
                        ' The code-list matching below uses this validated name, while the
                        ' dictionary lookup uses the raw FieldNameCode.
                        .dbName = ValidateDBaseFieldName(UCase(FieldNameCode))
                        .dbLength = FieldLength
                        ' Only date columns keep their type. Every other DAO type, numeric
                        ' included, is stored as text, so the text branch below applies to every
                        ' non-date field.
                        If FieldType = DAO.DataTypeEnum.dbDate Then
                            .dbType = FieldTypes.Date_
                        Else
                            .dbType = FieldTypes.Text
                        End If
                        .Category = Category
                        .Human = Human
                        .Animal = Animal
                        .Food = Food
                    End With
                    'See if the field is listed in the dictionary collection. If so use the description it provides.
                    With g_LabDataFields(g_NumLabDataFields_WithoutAbx)
                        ' A name missing from the dictionary returns "0", which Val turns into 0
                        ' and sends down the Else branch. Either branch overwrites the category
                        ' assigned above, so the final category comes from the dictionary or is
                        ' "Other".
                        dfNum = Val(GetCollectionItem(col_Definitions, FieldNameCode, "0"))
                        If dfNum > 0 Then
                            .Description = datafields(dfNum).Description
                            .Category = datafields(dfNum).Category
                        Else
                            .Description = .dbName
                            .Category = "Other"
                        End If
                        ' Given the assignment above, only Text or Date_ can reach this point.
                        Select Case .dbType
                            Case FieldTypes.Date_, FieldTypes.Numeric, FieldTypes.Antibiotic
                                IsTextDict = False
                            Case FieldTypes.Text
                                IsTextDict = True
                            Case Else
                                IsTextDict = False
                        End Select

                        If IsTextDict Then
                            ' An empty list type means the field has no code list. Only the Case
                            ' Else below can change it to "TABLE" or "FILE".
                            .CodeList.DictListType = String.Empty

                            Select Case .dbName
                                ' Fields matched in this case and the next three empty cases get
                                ' no code list and no temporary file.
                                Case "COUNTRY_A", "LABORATORY", "COMMENT"
                                    'leave blank, no standard dictionary
                                Case "ORIGIN", "PATIENT_ID", _
                                     "FIRST_NAME", "LAST_NAME", _
                                     "SEX", "AGE", _
                                     "PAT_TYPE", "WARD_TYPE" 'user-defined dictionaries
                                Case "SPEC_NUM", "SPEC_TYPE", "SPEC_REAS", "SPEC_CODE", _
                                     "ORGANISM", "ORG_TYPE", "BETA_LACT", "ESBL", "MRSA", "VRE", "MRSA_SCRN", "INDUC_CLI"
                                Case "MECA_PCR", "PBP2A_AGGL", "CARBAPENEM"
                                    'commercial antibiograms not part of standard CALNEVIO dictionary

                                Case "WARD"
                                    ' Fills DictCalnevioValues from the WARD values of the source
                                    ' table. Its entries are read from index 1, so index 0 of
                                    ' Locations stays at its defaults.
                                    GetCodesFromDataFile(dbSource, tableSource.Name, "WARD", DictCalnevioValues, 500)
                                    ReDim Locations(UBound(DictCalnevioValues))
                                    For i = 1 To UBound(DictCalnevioValues)
                                        Locations(i).LocationCode = DictCalnevioValues(i).Code
                                        Locations(i).LocationName = DictCalnevioValues(i).Text
                                    Next i

                                Case "DEPARTMENT"
                                    GetCodesFromDataFile(dbSource, tableSource.Name, "DEPARTMENT", Departments, 500)
                                    ' An upper bound of 0 means the file supplied no department
                                    ' codes, so the built-in defaults are used instead.
                                    If UBound(Departments) = 0 Then
                                        DefineDefaultDepartments(Departments)
                                    Else
                                        'version 5 did not provide the division between "departments" and "wards"
                                        'so we will try to match up more ward information using standard data entry program guidelines.
                                        Dim DefaultDepartments(0) As CodeText
                                        ' Builds a lookup from default code to default text. A
                                        ' department found in the data whose code matches takes
                                        ' the default text; otherwise the code itself becomes its
                                        ' text. Either text is then translated for display.
                                        DefineDefaultDepartments(DefaultDepartments)
                                        CodeList_Default = New Collection
                                        For i = 1 To UBound(DefaultDepartments)
                                            ' Collection.Add raises an error on a repeated key,
                                            ' which here would go to ErrorHandler.
                                            CodeList_Default.Add(DefaultDepartments(i).Text, DefaultDepartments(i).Code)
                                        Next

                                        For i = 1 To UBound(Departments)
                                            With Departments(i)
                                                .Text = GetCollectionItem(CodeList_Default, Departments(i).Code, Departments(i).Code)
                                                Departments(i).TextDisplay = ivDictTranslate(Departments(i).Text)
                                            End With
                                        Next
                                    End If

                                Case "INSTITUT"
                                    GetCodesFromDataFile(dbSource, tableSource.Name, "INSTITUT", Institutions, 50)
                                    ' With no institution codes in the file, two entries are
                                    ' built. The first uses the laboratory's own code (through
                                    ' SmartLowerCase) and name. The second is "oth"/"Other", with
                                    ' its display text translated.
                                    If UBound(Institutions) = 0 Then
                                        ReDim Institutions(2)
                                        For i = 1 To 2
                                            With Institutions(i)
                                                Select Case i
                                                    Case 1
                                                        .Code = SmartLowerCase(Laboratory.LaboratoryCode)
                                                        .Text = Laboratory.LaboratoryName
                                                        .TextDisplay = Laboratory.LaboratoryName
                                                    Case 2
                                                        .Code = "oth"
                                                        .Text = "Other"
                                                        .TextDisplay = ivDictTranslate("Other")
                                                End Select
                                            End With
                                        Next
                                    End If
                                Case Else
                                    'check to see if there is a table in the data file with the same name.
                                    ReDim CodeList(0)
                                    GetCodesFromDataFile(dbSource, tableSource.Name, .dbName, DictCalnevioValues, 500)
                                    ' The order of preference is values found in the data file
                                    ' ("TABLE"), then an external dictionary file named by the
                                    ' data dictionary ("FILE"), then no code list at all.
                                    If UBound(DictCalnevioValues) > 0 Then
                                        ReDim CodeList(UBound(DictCalnevioValues))
                                        .CodeList.DictListType = "TABLE"
                                        For i = 1 To UBound(DictCalnevioValues)
                                            CodeList(i).DictCalnevioCode = DictCalnevioValues(i).Code
                                        Next
                                    Else
                                        If dfNum > 0 Then
                                            'check to see if there is an external data dictionary collection
                                            ' and its structure then used in the in-memory g_LabDataFields() definition
                                            .CodeList.DictFileInfo.FileNameOnly = datafields(dfNum).CodeList.DictFileInfo.FileNameOnly
                                            ' The dictionary's file settings are copied only when
                                            ' it names a file. An empty name leaves the list type
                                            ' empty, so nothing is saved below.
                                            If .CodeList.DictFileInfo.FileNameOnly <> String.Empty Then
                                                .CodeList.DictFileInfo.FilePath = datafields(dfNum).CodeList.DictFileInfo.FilePath
                                                .CodeList.DictFieldNameCalnevioCode = datafields(dfNum).CodeList.DictFieldNameCalnevioCode
                                                .CodeList.DictFieldNameDescription = datafields(dfNum).CodeList.DictFieldNameDescription
                                                .CodeList.DictListType = "FILE"
                                                .CodeList.DictFileFormat = DataFileFormats.DBASE
                                            End If
                                        End If
                                    End If

                                    'create program-scope temporary storage of dictionary definition
                                    ' 1=Code, 3-Description
                                    If .CodeList.DictListType <> String.Empty Then
                                        ' In the "FILE" case CodeList still has only index 0, so
                                        ' no codes go with the field number. In the "TABLE" case
                                        ' only DictCalnevioCode is filled for indices 1 and up.
                                        SaveNewCodesToTempFile(g_NumLabDataFields_WithoutAbx, CodeList)
                                    End If

                            End Select

                        End If
                    End With

                End If

            Next
        End With

        'Set the isolate listing property
        For j = 1 To UBound(g_LabDataFields)
            ' Exactly nine field names get IsolateListing set to True, and every other field is
            ' explicitly set to False.
            With g_LabDataFields(j)
                'Set isolate listing property
                Select Case .dbName
                    Case "PATIENT_ID", "WARD", "SPEC_NUM", "SPEC_DATE", "SPEC_TYPE", "LOCAL_SPEC", "ORGANISM", "ORG_TYPE", "LOCAL_ORG"
                        g_LabDataFields(j).IsolateListing = True
                    Case Else
                        g_LabDataFields(j).IsolateListing = False
                End Select
            End With
        Next j

        ' Runs after the field pass, once g_LabDataFields is complete.
        DefineDefaultClinicalReportFormat()

        'Associate standard fields for code and other
        'lookups with specific field positions
        FPos.FindStandardFields(g_LabDataFields, 1)

        ' Runs before the sort below, which reads DrugName. The field pass set DrugName only for
        ' X-prefixed codes.
        GetDrugInformation(g_LabDrugs)

        ' Both panel arrays are indexed by panel and drug position. The sort further down changes
        ' which drug sits at each position but not how many there are.
        ReDim g_DrugPanels(g_NumPanels, UBound(g_LabDrugs))
        ReDim g_DrugPanelsSelective(g_NumPanels, UBound(g_LabDrugs))

        ReDim g_ExpertRulesAbxPanels(g_NumPanels)

        ' The defaults come from the file's first antibiotic column, because the sort has not run
        ' yet. With no drugs, only the reference is set, to "CLSI", and DefaultTestMethod is left
        ' unchanged.
        If UBound(g_LabDrugs) >= 1 Then
            Laboratory.BreakpointReference = g_LabDrugs(1).DrugGuideline
            Laboratory.DefaultTestMethod = g_LabDrugs(1).TestMethod
        Else
            Laboratory.BreakpointReference = "CLSI"
        End If

        Dim LabDrugsCopy() As Drug
        ReDim LabDrugsCopy(UBound(g_LabDrugs))
        ' The sort is skipped for zero or one drug, since a single entry is already in order.
        If UBound(g_LabDrugs) > 1 Then
            'Add dictionary for antibiotic numbers
            'Create an array & dbase structure for storing the Drug Information IDs and abx names
            Dim SortDrug_rs As DAO.Recordset = Nothing
            Dim SortedDrug_rs As DAO.Recordset = Nothing
            Dim SortDrug_Fields(-1) As DataField
            Dim SortDrugArray(-1) As Drug
            'Expand the g_drug properties array to accommodate drug dictionary
            ReDim SortDrugArray(UBound(g_LabDrugs))
            ' The temporary table has three text columns: the original drug index, the drug name
            ' and the test method number.
            ReDim SortDrug_Fields(3)
            With SortDrug_Fields(1)
                .dbLength = 3
                .dbName = "Number"
                .dbType = FieldTypes.Text
                .Description = "Antibiotic number"
            End With
            With SortDrug_Fields(2)
                .dbLength = 60
                .dbName = "Drugs"
                .dbType = FieldTypes.Text
                .Description = "Drugs"
            End With
            With SortDrug_Fields(3)
                .dbLength = 1
                .dbName = "Method"
                .dbType = FieldTypes.Text
                .Description = "Method"
            End With

            ' Removes any leftover session file so that CreateAccessFile starts from a new file.
            If FileExists(g_TemporaryFilesPath, g_TempFileCalnevioSession, True, False) Then
                Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
            End If
            If Not CreateAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, False) Then
                GoTo Exit_Function
            End If
            If Not OpenAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, dbWKSP, False) Then
                GoTo Exit_Function
            End If
            SortDataFile = "SortAntibiotics"
            If CreateAccessTableDef(dbWKSP, SortDataFile, SortDrug_Fields) Then
                If OpenAccessRecordset(dbWKSP, SortDrug_rs, SortDataFile, DAO.RecordsetTypeEnum.dbOpenDynaset) Then
                    With SortDrug_rs
                        'write the record to the access file
                        For j = 1 To UBound(g_LabDrugs)
                            .AddNew()
                            ' The original index is stored as text so that each sorted row can
                            ' point back to its drug. If drug 3 sorts first, SortDrugArray(1)
                            ' receives g_LabDrugs(3).
                            .Fields("Number").Value = CStr(j)
                            .Fields("Drugs").Value = g_LabDrugs(j).DrugName
                            .Fields("Method").Value = CStr(g_LabDrugs(j).TestMethod)
                            .Update()
                        Next j
                        ' Rows are sorted by method, then by name. Both columns are text, so the
                        ' method numbers are compared as strings. In DAO, Sort applies only to a
                        ' recordset opened afterwards, which is why the next line opens one.
                        .Sort = "Method,Drugs"
                        SortedDrug_rs = .OpenRecordset()
                    End With
                    With SortedDrug_rs
                        .MoveFirst()
                        For j = 1 To UBound(g_LabDrugs)
                            ' Val turns the stored text index back into a number, which selects
                            ' the drug to place at position j.
                            SortDrugArray(j) = g_LabDrugs(Val(.Fields("Number").Value))
                            .MoveNext()
                        Next j
                    End With
                    'Resave the g_drugs array
                    For j = 1 To UBound(g_LabDrugs)
                        g_LabDrugs(j) = SortDrugArray(j)
                    Next j
                End If
            End If
            If Not SortDrug_rs Is Nothing Then SortDrug_rs.Close()
            SortDrug_rs = Nothing
            If Not SortedDrug_rs Is Nothing Then SortedDrug_rs.Close()
            SortedDrug_rs = Nothing
            ' The table is dropped, the database closed and the file deleted on the success path.
            ' Setting dbWKSP to Nothing here stops the cleanup block from repeating the close.
            DeleteTableName(dbWKSP, SortDataFile)
            dbWKSP.Close()
            dbWKSP = Nothing
            If FileExists(g_TemporaryFilesPath, g_TempFileCalnevioSession, True, False) Then
                Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
            End If
        End If

        ' Breakpoints and profile names are refreshed only after the drug order is final.
        UpdateBreakpoints()
        SetProfileNames()
        ' Closed and cleared here so that the cleanup block skips it.
        dbSource.Close()
        dbSource = Nothing

        ' The only place the result becomes True. Every earlier exit leaves it False.
        CreateNewLabFromData = True

Exit_Function:
        ' Each cleanup step is still attempted when an earlier one fails, for example when a file
        ' is already gone.
        On Error Resume Next
        If Not dbSource Is Nothing Then
            dbSource.Close()
            dbSource = Nothing
        End If
        ' dbWKSP is still set only when an exit happened during the sort. In that case the session
        ' file is also deleted here.
        If Not dbWKSP Is Nothing Then
            dbWKSP.Close()
            dbWKSP = Nothing
            If FileExists(g_TemporaryFilesPath, g_TempFileCalnevioSession, True, False) Then
                Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
            End If
        End If
        'Remove shared data file created if necessary
        FileHelper.RemoveTempFile(fileSourceName.DisplayPath & fileSourceName.DisplayName)
        Exit Function
ErrorHandler:
        ' Reports the error without ending the program. Resume Exit_Function then clears it and
        ' runs the same cleanup, leaving the result False.
        errMsg(Err, "CreateNewLabFromData", MODULE_NAME, False, False)
        Resume Exit_Function
        Resume
    End Function


End Class
End Namespace
