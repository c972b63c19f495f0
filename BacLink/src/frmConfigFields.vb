' Lets the user pair each displayed export field and each antibiotic row with a column of a sample
' data file or with a fixed value, and writes those pairings straight into BacLinkFields,
' ImportFileDrugs and BaclinkConfig. LoadSampleFile opens the sample and builds the 1-based column
' list ConfigSampleFileFields; for database and spreadsheet formats it also caches up to MaxRows
' rows in FirstFewRows. ReadNextRecord then shows each column with its value from the next line or
' cached row in lstLocalFields. lvCalnevioFields lists the displayed normal fields first and the
' antibiotic rows after them, and GetAntibioticNumber turns a list position into an
' ImportFileDrugs index. Add, Insert, Delete and Define keep that array and the rows in step. For
' fixed-width files, clicks on the sample line toggle boundary flags in FixedPositionTaken, and
' the column list is rebuilt from those flags.
#Region "Imports statements"
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.Reflection
Imports System.Text

Imports Microsoft.Office.Interop

Imports TorroTec
Imports TorroTec.DynamicTranslator

#End Region

Namespace BacLink
''' <summary>
''' Dialog that pairs each CALNEVIO field and antibiotic row with either a column of a sample file or
''' a fixed value. Arrays here are used from index 1. Index 0 is either unused or, in the local
''' list, the "none of the below" row.
''' </summary>
Friend Class frmConfigFields

	#Region "Module Declarations"
	''' <summary>
	''' Passed to SystemErrorHandler by every error handler in this form, together with the
	''' procedure name.
	''' </summary>
	Private Const MODULE_NAME As String = "frmConfigFields"

	''' <summary>
	''' Number of normal-field rows at the top of lvCalnevioFields.
	''' </summary>
	Dim m_NumNormalCalnevioFieldsDisplay As Integer
	''' <summary>
	''' Set by lvCalnevioFields_SelectedIndexChanged to the BacLinkFields index read from the
	''' selected normal row's Tag. It is 0 when an antibiotic row is selected or nothing is
	''' selected, and AdjustDateCombo then looks at BacLinkFields(0).
	''' </summary>
	Dim m_BacLinkFieldNumber As Integer
	''' <summary>
	''' ImportFileDrugs index of the selected antibiotic row, or 0 when the selection is a normal
	''' row or empty. A value of 0 makes AdjustAntibioticButtons switch off Delete, Define and
	''' Insert.
	''' </summary>
	Dim m_AntibioticNumber As Integer
	''' <summary>
	''' The 1-based list position of the first antibiotic row, always m_NumNormalCalnevioFieldsDisplay
	''' + 1.
	''' </summary>
	Dim m_FirstAntibioticField As Integer

	'Array for fixed field positions
	Dim m_ParseFixedLine As String

	'Structure of new data file (local side is actually SampleFile)
	Dim ConfigSampleFileFields() As Type_ImportNormalFields
	''' <summary>
	''' One flag per character position of a fixed-width line. A True flag at index p marks a
	''' boundary, so a new column starts at character p + 1 (1-based). FixPosition sets the flags,
	''' the picture clicks toggle them, and GetFixedFieldsFromPositions reads them.
	''' </summary>
	Dim FixedPositionTaken() As Boolean
	''' <summary>
	''' Created by LoadSampleFile only for text-based formats (delimited, fixed width and the
	''' converted Vitek_Observa copy), read by ReadNextRecord and disposed by CloseSampleFile. Only
	''' ReadLine is called on it, and ReadLine returns the raw line whatever TextFieldType is set.
	''' </summary>
	Dim SampleTextFileReader As FileIO.TextFieldParser

    ''' <summary>
    ''' Cap on the number of rows LoadSampleFile caches for dBASE, Access, NARMS and spreadsheet
    ''' formats, so the Next button can step through at most this many rows of those files.
    ''' </summary>
    Private Const MaxRows As Integer = 10
    ''' <summary>
    ''' Index into FirstFewRows of the row now shown. It starts at -1 because ReadNextRecord
    ''' increments it before reading, so the first call shows row 0. LoadSampleFile resets it for
    ''' each new file.
    ''' </summary>
    Private Property CurrentRowIndex As Integer = -1
    ''' <summary>
    ''' Cached sample rows for database and spreadsheet formats. Each row maps a column name, or
    ''' "FIELD n" when the sheet has no header, to its raw value. LoadSampleFile fills it and
    ''' ReadNextRecord reads it.
    ''' </summary>
    Private ReadOnly Property FirstFewRows As New List(Of Dictionary(Of String, Object))

    ''' <summary>
    ''' Replaces every caption, button text and the window title with the matching resource string
    ''' for the current language.
    ''' </summary>
    Protected Overrides Sub ApplyTranslations()

		' Form controls
        _Label1_2.Text = TorroTec_Resources.ClickOnAWHONETDataFieldAndOnTheCorrespondingFieldFromYourDataFile
        _Label1_3.Text = TorroTec_Resources.ClickEqualToMatchTwoFields
        _Label1_0.Text = TorroTec_Resources.SelectASampleDataFile
        fraLocalFields.Text = TorroTec_Resources.DataFieldsInTheoriginalFile1
        _cmdSampleFile_0.Text = TorroTec_Resources.SelectASampleDataFile
        _cmdSampleFile_1.Text = TorroTec_Resources.Next1
        _cmdSampleFile_2.Text = TorroTec_Resources.Close1
        lblDateFormat.Text = TorroTec_Resources.DateFormat
        lblFixedValue.Text = TorroTec_Resources.FixedValue
        fraCalnevioFields.Text = TorroTec_Resources.DataFieldsNewFile1
        _cmdModifyAntibioticList_3.Text = TorroTec_Resources.Insert1
        _cmdModifyAntibioticList_1.Text = TorroTec_Resources.Delete1
        DefineFieldButton.Text = TorroTec_Resources.Define1
        _cmdModifyAntibioticList_0.Text = TorroTec_Resources.Add1
        _Label2_1.Text = TorroTec_Resources.Antibiotics
        OkButton.Text = TorroTec_Resources.OK1
        ModifyTheListOfDataFieldsButton.Text = TorroTec_Resources.ModifyTheListOfDataFields

        ' Form title
        Me.Text = TorroTec_Resources.DataFields

    End Sub

    ''' <summary>
    ''' Appends one empty antibiotic and its list row or rows, then selects the new last row.
    ''' </summary>
    Private Sub AddAntibiotic()

        ' The upper bound is always Length - 1, so ReDim Preserve to the current Length adds
        ' exactly one slot. For example, Length 4 (slot 0 plus drugs 1 to 3) becomes Length 5, and
        ' the new drug is number 4.
        ReDim Preserve ImportFileDrugs(ImportFileDrugs.Length)
        ' A method of -1 means not defined, and MakeAntibioticDisplayName shows it as undefined.
        ImportFileDrugs(ImportFileDrugs.Length - 1).DrugTestMethod = -1

        With lvCalnevioFields
            ' Variable-sequence files get a name row and then a result row for each drug.
            ' DisplayCalnevioFieldList uses the same order, and GetAntibioticNumber depends on it
            ' to tell name rows from result rows.
            If BaclinkConfig.ImportFile.VariableSequence Then
                .Items.Add(New ListViewItem(MakeAntibioticDisplayName(ImportFileDrugs.Length - 1, "ABXNAME") & " = <" & TorroTec_Resources.None & ">") With {
                    .Tag = ""
                })
                .Items.Add(New ListViewItem(MakeAntibioticDisplayName(ImportFileDrugs.Length - 1, "ABXRESULT") & " = <" & TorroTec_Resources.None & ">") With {
                    .Tag = ""
                })
            Else
                .Items.Add(New ListViewItem(MakeAntibioticDisplayName(ImportFileDrugs.Length - 1, "ABXRESULT") & " = <" & TorroTec_Resources.None & ">") With {
                    .Tag = ""
                })
            End If

            ' Selecting the new row raises lvCalnevioFields_SelectedIndexChanged, which resets the
            ' date combo and the antibiotic buttons for it; EnsureVisible scrolls the row into
            ' view.
            .Items(.Items.Count - 1).Selected = True
            lvCalnevioFields.EnsureVisible(lvCalnevioFields.SelectedItems(0).Index)
        End With

        ' Add is switched off once the array length reaches 105. AdjustAntibioticButtons applies
        ' the same limit, and DeleteAntibiotic switches Add back on below it.
        If ImportFileDrugs.Length >= 105 Then _cmdModifyAntibioticList_0.Enabled = False

    End Sub

    ''' <summary>
    ''' Sets which antibiotic buttons and the fixed-value box can be used. A number of 0 stands for
    ''' a normal field row or no selection. The ByRef parameters are read but never changed.
    ''' </summary>
    Private Sub AdjustAntibioticButtons(
                                        ByRef TheAntibioticNumber As Integer,
                                        ByRef TheAntibioticResultField As Boolean)

        ' No antibiotic row is selected, so Delete, Define and Insert are off. Add is switched off
        ' only when the import file has no antibiotic results; otherwise it keeps its current
        ' state.
        If TheAntibioticNumber = 0 Then
            _cmdModifyAntibioticList_1.Enabled = False
            DefineFieldButton.Enabled = False
            _cmdModifyAntibioticList_3.Enabled = False

            If Not BaclinkConfig.ImportFile.HasAntibioticResults Then
                _cmdModifyAntibioticList_0.Enabled = False
            End If

            ' Fixed values are accepted only for normal fields, so the box is usable only here.
            With txtFixedValue
                .BackColor = System.Drawing.SystemColors.Window
                .Enabled = True
            End With

        Else
            ' Add follows the same 105 limit used in AddAntibiotic and DeleteAntibiotic.
            _cmdModifyAntibioticList_0.Enabled = ImportFileDrugs.Length < 105
            _cmdModifyAntibioticList_1.Enabled = True

            With BaclinkConfig.ImportFile
                ' For a variable-sequence file with one method per line, Define and Insert stay
                ' off. Otherwise Insert is on, and Define is on only when the selected row is a
                ' result row.
                If .VariableSequence AndAlso Not .MultipleMethodsPerLine Then
                    DefineFieldButton.Enabled = False
                    _cmdModifyAntibioticList_3.Enabled = False
                Else
                    DefineFieldButton.Enabled = TheAntibioticResultField
                    _cmdModifyAntibioticList_3.Enabled = True
                End If
            End With

            ' MatchDataFields ignores the fixed value for antibiotic rows, so the box is emptied
            ' and locked while one is selected.
            With txtFixedValue
                .Text = ""
                .Enabled = False
            End With

        End If

    End Sub

    ''' <summary>
    ''' Switches the local frame between the "select a sample file" button and the controls that
    ''' work on a loaded file.
    ''' </summary>
    Private Sub AdjustLocalFrame(ByVal FileLoaded As Boolean)

		_cmdSampleFile_0.Visible = Not FileLoaded
		_cmdSampleFile_1.Visible = FileLoaded
		_cmdSampleFile_2.Visible = FileLoaded
        picParseFixedLineContainer.Visible = FileLoaded
        lstLocalFields.Visible = FileLoaded

		txtFixedValue.Visible = FileLoaded
		cmbDateFormats.Visible = FileLoaded
		lblDateFormat.Visible = FileLoaded
		lblFixedValue.Visible = FileLoaded


		' This overrides the assignment above: the fixed-line ruler and its scrollbar show only
		' for fixed-column files that have a file loaded.
		If BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.TextFixedColumns Then
			picParseFixedLineContainer.Visible = FileLoaded
		Else
			picParseFixedLineContainer.Visible = False
		End If

    End Sub

    ''' <summary>
    ''' Disposes the text reader if one exists and returns the frame to its "select file" state.
    ''' Database and spreadsheet formats have no reader to dispose.
    ''' </summary>
    Private Sub CloseSampleFile()

		If Not SampleTextFileReader Is Nothing Then SampleTextFileReader.Dispose()

		AdjustLocalFrame(False)

	End Sub
    ''' <summary>
    ''' Counts the BacLinkFields entries from index 1 that have IncludeInDisplay set, because only
    ''' those get a row. For example, 12 displayed fields put the first antibiotic at list position
    ''' 13 (item index 12). This must run again whenever the display flags change, before
    ''' DisplayCalnevioFieldList and before any position lookup.
    ''' </summary>
    Private Sub CountDisplayFields()

        'Count the number of fields to be displayed in ListView
        m_NumNormalCalnevioFieldsDisplay = 0

        For i As Integer = 1 To UBound(BacLinkFields)
            If BacLinkFields(i).ImportField.IncludeInDisplay Then m_NumNormalCalnevioFieldsDisplay += 1
        Next i

        m_FirstAntibioticField = m_NumNormalCalnevioFieldsDisplay + 1

    End Sub

    ''' <summary>
    ''' Sets the CALNEVIO code, the potency and, for multi-method files, the test method of the
    ''' selected antibiotic. It first checks that no antibiotic already uses the same code.
    ''' </summary>
    Private Sub DefineAntibiotic()
        Dim ABXCode As String = ""
        Dim ABXPotency As String = ""
        Dim ABXResultField As String = ""
        Dim abxTableName As String = ""
        Dim ResultColumnName As String
        Dim ThisAbxNumber As Integer
        Dim ThisAbxResultField As Boolean
        Dim AbxTestMethod As Drug.TestCodes
        Dim AbxListIndex As Integer

        On Error GoTo ProcError
        ' 1-based list position of the selected row. With nothing selected, SelectedItems(0)
        ' raises an error, and ProcError reports it.
        AbxListIndex = lvCalnevioFields.Items.IndexOf(lvCalnevioFields.SelectedItems(0)) + 1
        ThisAbxNumber = GetAntibioticNumber(AbxListIndex, ThisAbxResultField)

        ' For fixed-sequence files the result column must already be matched, because its name is
        ' what the define dialog is given.
        ABXResultField = ImportFileDrugs(ThisAbxNumber).DrugResultField
        If Not BaclinkConfig.ImportFile.VariableSequence Then
            If String.IsNullOrEmpty(ABXResultField) Then
                MessageBox.Show(TorroTec_Resources.PleaseMatchThisFieldBeforeDefiningTheAntibiotic)
                Return
            End If
            ' Code result field
            ResultColumnName = "ANTIBIOTIC"
            abxTableName = ABXResultField

            ' The matched column name goes to the dialog as a one-element list. Any result other
            ' than OK leaves the drug unchanged.
            Using dlgDefineAntibiotic As New BacLinkDefineAntibiotic(BaclinkConfig, BacLinkFields, AntibioticsTable, New List(Of String) From {abxTableName})
                Select Case FormHelper.ShowModalChild(Me, dlgDefineAntibiotic, False, FormStartPosition.CenterParent)
                    Case System.Windows.Forms.DialogResult.OK
                        ' Only the first result row is used. Its code column holds the code
                        ' followed by the potency: the first three characters become the code and
                        ' the rest the potency, so "XYZ30" gives "XYZ" and "30". A code shorter
                        ' than three characters raises an error, which ProcError reports.
                        Dim results As DataTable = dlgDefineAntibiotic.RetrieveResults(AbxTestMethod)
                        Dim code As String = DatabaseHelper.NullSafeString(results.Rows(0)(BacLinkDefineAntibiotic.ColumnNames.AbxCodeColumnHeader))
                        ABXCode = code.Substring(0, 3)
                        ABXPotency = Mid(code, 4)
                        Dim name As String = DatabaseHelper.NullSafeString(results.Rows(0)(BacLinkDefineAntibiotic.ColumnNames.AbxNameColumnHeader))
                    Case Else
                        Exit Sub
                End Select
            End Using
        Else
            ' Varsequence form
            ' VarSeq columns are Abxname and Abxresult. Need to make an Abxresult if only have Abxname column.
            ResultColumnName = CStr(CommonFields.Microbiology.TestMethod)

            ' Takes the description of the export field whose dbName equals the test-method field
            ' to use as the dialog's label. If no field matches, the label stays empty.
            Dim abxName As String = String.Empty
            For i As Integer = 1 To BacLinkFields.Count - 1
                If BacLinkFields(i).ExportField.dbName = ResultColumnName Then
                    abxName = BacLinkFields(i).ExportField.Description
                    Exit For
                End If
            Next
            ' Each choice pairs the enum name, which comes back as the code, with its translated
            ' label.
            Dim chooseAbxCode As New List(Of Tuple(Of String, String)) From {
                Tuple.Create(Drug.TestCodes.DiskDiffusion.ToString, TorroTec_Resources.DiskDiffusion),
                Tuple.Create(Drug.TestCodes.MIC.ToString, TorroTec_Resources.MIC),
                Tuple.Create(Drug.TestCodes.Etest.ToString, TorroTec_Resources.Etest)
            }

            Using dlgDefineAbxCode As New BacLinkDefineGenericCode(
                New List(Of String) From {abxTableName}, chooseAbxCode, abxName
            )
                Select Case FormHelper.ShowModalChild(Me, dlgDefineAbxCode, False, FormStartPosition.CenterParent)
                    Case System.Windows.Forms.DialogResult.OK
                        Dim results As DataTable = dlgDefineAbxCode.RetrieveResults()
                        ABXCode = DatabaseHelper.NullSafeString(results.Rows(0)(BacLinkDefineGenericCode.ColumnNames.CodeColumnHeader))
                        Dim description As String = DatabaseHelper.NullSafeString(results.Rows(0)(BacLinkDefineGenericCode.ColumnNames.DescriptionColumnHeader))
                        Dim resultSelected As String = ABXCode
                        ' Maps the returned name back to the enum. A name that matches none of the
                        ' three leaves AbxTestMethod at its default of 0.
                        Select Case resultSelected
                            Case Drug.TestCodes.DiskDiffusion.ToString
                                AbxTestMethod = Drug.TestCodes.DiskDiffusion
                            Case Drug.TestCodes.MIC.ToString
                                AbxTestMethod = Drug.TestCodes.MIC
                            Case Drug.TestCodes.Etest.ToString
                                AbxTestMethod = Drug.TestCodes.Etest
                        End Select

                    Case Else
                        Exit Sub
                End Select
            End Using
        End If

        ' Only files with several methods per line keep the method chosen in the dialog. Otherwise
        ' the method comes from the first MethodTested flag that is set, checked in the order disk
        ' diffusion, MIC, Etest. If no flag is set, the dialog's value stays.
        If BaclinkConfig.ImportFile.MultipleMethodsPerLine Then
            ' Disk/MIC method is specified in output field HasAntibioticResults (e.g. SIRX)
        ElseIf BaclinkConfig.ImportFile.MethodTested(0) Then
            AbxTestMethod = Drug.TestCodes.DiskDiffusion
        ElseIf BaclinkConfig.ImportFile.MethodTested(1) Then
            AbxTestMethod = Drug.TestCodes.MIC
        ElseIf BaclinkConfig.ImportFile.MethodTested(2) Then
            AbxTestMethod = Drug.TestCodes.Etest
        Else
            ' This shouldn't happen...
        End If

        Dim str As String
        ' Builds the key used to detect duplicates. A method above zero compares the code alone;
        ' zero or -1 compares the code followed by the potency.
        If AbxTestMethod > 0 Then
            str = ABXCode
        Else
            str = ABXCode & ABXPotency
        End If

        Dim cur As Integer = 0
        Dim TestCodeClash As Boolean = False

        If ABXCode <> "" Then
            ' Checks every drug from 1 to the upper bound against the key and stops at the first
            ' match.
            For cur = 1 To UBound(ImportFileDrugs)
                With ImportFileDrugs(cur)
                    If BaclinkConfig.ImportFile.MultipleMethodsPerLine Then
                        ' With several methods per line, a clash also needs the same method, so
                        ' one code may appear once per method. Any nonzero method counts as True
                        ' here and compares the code alone.
                        If AbxTestMethod = .DrugTestMethod Then
                            If AbxTestMethod Then
                                If str = .DrugCalnevioCode Then
                                    TestCodeClash = True
                                    Exit For
                                End If
                            ElseIf str = .DrugCalnevioCode & ImportFileDrugs(cur).DrugCalnevioPotency Then
                                TestCodeClash = True
                                Exit For
                            End If
                        End If
                    Else
                        ' With one method per line the method is not compared; only the code, or
                        ' code plus potency, must differ.
                        If AbxTestMethod Then
                            If str = .DrugCalnevioCode Then
                                TestCodeClash = True
                                Exit For
                            End If
                        ElseIf str = .DrugCalnevioCode & ImportFileDrugs(cur).DrugCalnevioPotency Then
                            TestCodeClash = True
                            Exit For
                        End If
                    End If
                End With
            Next

            If TestCodeClash Then
                MsgBox(str & vbCr & vbCr & TorroTec_Resources.ThisAntibioticHasAlreadyBeenSelected)
            Else
                ' Saves the code and potency. The method is kept only for multi-method files;
                ' otherwise it is reset to -1, and MakeAntibioticDisplayName shows the method only
                ' for multi-method files anyway.
                With ImportFileDrugs(ThisAbxNumber)
                    .DrugCalnevioCode = ABXCode
                    .DrugCalnevioPotency = ABXPotency
                    If BaclinkConfig.ImportFile.MultipleMethodsPerLine Then
                        .DrugTestMethod = AbxTestMethod
                    Else
                        .DrugTestMethod = -1   'Not Defined
                    End If
                End With
                ' Rewrites the selected row using the new code. Define is enabled only on result
                ' rows, so the row is always the ABXRESULT form.
                If ABXResultField = "" Then ABXResultField = "<" & TorroTec_Resources.None & ">"
                With lvCalnevioFields.SelectedItems(0)
                    .Text = MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & ABXResultField
                End With
                lvCalnevioFields.EnsureVisible(lvCalnevioFields.SelectedItems(0).Index)
            End If
        End If

ProcExit:
        Exit Sub

' Errors are reported, not raised, and control returns through ProcExit.
ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "DefineAntibiotic", MODULE_NAME, False, False)
        Resume ProcExit
        Resume
    End Sub
	''' <summary>
	''' Removes the selected antibiotic by shifting every later drug down one slot, rewriting the
	''' rows they now occupy, and then cutting one slot and one or two rows off the end.
	''' </summary>
	Private Sub DeleteAntibiotic()
		Dim IX As Integer
		Dim LListIndex As Integer
		Dim ThisAbxNumber As Integer
		Dim InsDelAbxNumber As Integer
		Dim DrugName As String
		Dim DrugResultField As String
		Dim IXinListView As Integer

        ' The flag returned by GetAntibioticNumber is not needed here, so a literal is passed.
        LListIndex = lvCalnevioFields.Items.IndexOf(lvCalnevioFields.SelectedItems(0)) + 1
        InsDelAbxNumber = GetAntibioticNumber(LListIndex, False)

        ' Example: with drugs 1 to 4, deleting drug 2 copies 3 into 2 and 4 into 3, and relabels
        ' those rows. The array then shrinks to three drugs and the last row or pair is removed.
        For ThisAbxNumber = InsDelAbxNumber To (UBound(ImportFileDrugs) - 1)
            With ImportFileDrugs
                .SetValue(.GetValue(ThisAbxNumber + 1), ThisAbxNumber)
                DrugName = ImportFileDrugs(ThisAbxNumber).DrugNameField
                DrugResultField = ImportFileDrugs(ThisAbxNumber).DrugResultField
            End With
            If DrugName = "" Then DrugName = "<" & TorroTec_Resources.None & ">"
            If DrugResultField = "" Then DrugResultField = "<" & TorroTec_Resources.None & ">"
            If BaclinkConfig.ImportFile.VariableSequence Then
                ' In variable-sequence files, drug n's name row is item index
                ' m_FirstAntibioticField + 2(n - 1) - 1 and its result row is the next item. With
                ' m_FirstAntibioticField 13 and n 2, these are items 14 and 15.
                IXinListView = m_FirstAntibioticField + ((ThisAbxNumber - 1) * 2)
                lvCalnevioFields.Items.Item(IXinListView - 1).Text =
                    MakeAntibioticDisplayName(ThisAbxNumber, "ABXNAME") & " = " & DrugName
                lvCalnevioFields.Items.Item(IXinListView).Text =
                    MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & DrugResultField
            Else
                ' In fixed-sequence files, drug n has a single row at item index
                ' m_FirstAntibioticField + n - 2, so with 13 and n 2 it is item 13.
                IXinListView = m_FirstAntibioticField + ThisAbxNumber - 1
                lvCalnevioFields.Items.Item(IXinListView - 1).Text =
                    MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & DrugResultField
            End If
        Next ThisAbxNumber

        ' Shrinks the array by one. When only drug 1 was left, the upper bound becomes 0 and only
        ' slot 0 remains.
        If UBound(ImportFileDrugs) > 1 Then
            ReDim Preserve ImportFileDrugs(UBound(ImportFileDrugs) - 1)
        Else
            ReDim Preserve ImportFileDrugs(0)
        End If
        ' The texts were already shifted, so the surplus rows are always the last ones: one row,
        ' or two for variable-sequence files.
        lvCalnevioFields.Items.RemoveAt(lvCalnevioFields.Items.Count - 1)
		If BaclinkConfig.ImportFile.VariableSequence Then
			lvCalnevioFields.Items.RemoveAt(lvCalnevioFields.Items.Count - 1)
		End If
		' If the deleted row was at the end, the selection moves to the new last row. Selecting
		' raises SelectedIndexChanged, which updates the buttons.
		If LListIndex > lvCalnevioFields.Items.Count Then LListIndex = lvCalnevioFields.Items.Count
		lvCalnevioFields.Items.Item(LListIndex - 1).Selected = True

        ' Add is switched back on below the same limit of 105 used when adding.
        If UBound(ImportFileDrugs) < 105 Then
            _cmdModifyAntibioticList_0.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the boundary flags from the start positions and lengths already saved for every
    ''' BacLinkFields entry (displayed or not) and every drug. A fixed-width sample therefore opens
    ''' already split where earlier mappings put their columns.
    ''' </summary>
    Private Sub DetermineFixedPositions()

        ReDim FixedPositionTaken(0)

        For i As Integer = 1 To UBound(BacLinkFields)
            With BacLinkFields(i).ImportField
                FixPosition(.LocalStartPosition, .LocalFieldLength)
            End With
        Next i

        For i As Integer = 1 To UBound(ImportFileDrugs)
            With ImportFileDrugs(i)
                ' Drug name columns exist only in variable-sequence files; result columns are
                ' always marked.
                If BaclinkConfig.ImportFile.VariableSequence Then
                    FixPosition(.DrugNameStartPosition, .DrugNameLength)
                End If
                FixPosition(.DrugResultStartPosition, .DrugResultLength)
            End With
        Next i

    End Sub

    ''' <summary>
    ''' Marks the boundaries just before and just after one saved column. A start of 0 means the
    ''' column is unmapped or uses a fixed value, and it is skipped. The ByRef arguments are not
    ''' changed.
    ''' </summary>
    Private Sub FixPosition(
                            ByRef locStartPosition As Integer,
                            ByRef locLength As Integer)

        If locStartPosition <> 0 Then
            ' Grows the array so that index start + length - 1 exists. For example, start 5 and
            ' length 3 set flags 4 and 7, so GetFixedFieldsFromPositions begins columns at 5 and
            ' 8.
            If UBound(FixedPositionTaken) < locStartPosition + locLength Then
                ReDim Preserve FixedPositionTaken(locStartPosition + locLength)
            End If

            FixedPositionTaken(locStartPosition - 1) = True
            FixedPositionTaken(locStartPosition + locLength - 1) = True
        End If

    End Sub

    Private Function GetAntibioticNumber(
                                         ByRef TheListPosition As Integer,
                                         ByRef TheResultField As Boolean
    ) As Integer
		' Fixed sequence has one row per drug, so position 15 with m_FirstAntibioticField 13 is
		' drug 3. In variable sequence, position 16 gives retval 4, which is a result row of drug
		' ((4 - 1) \ 2) + 1 = 2. Only positions after the normal rows are passed in.
		Dim retval As Integer

		' Given the list index, what is the antibiotic number (0, 1, 2 etc)
		' and is it a result field?

		retval = TheListPosition - m_FirstAntibioticField + 1
		If Not BaclinkConfig.ImportFile.VariableSequence Then
			TheResultField = True
			GetAntibioticNumber = retval      '...equals antibioticNumber
		Else
			' An even retval is the result row and an odd one the name row. This pairing depends
			' on DisplayCalnevioFieldList and AddAntibiotic adding the name row before the result
			' row.
			TheResultField = (retval Mod 2 = 0)
			GetAntibioticNumber = ((retval - 1) \ 2) + 1  '...NOT equals antibioticnumber
		End If
	End Function
    ''' <summary>
    ''' Rebuilds ConfigSampleFileFields for a fixed-width file from the boundary flags. Column 1
    ''' always starts at character 1, and each True flag at index i opens a new column at i + 1.
    ''' </summary>
    Private Sub GetFixedFieldsFromPositions()
        Dim BeforeFirstComma As Boolean
        Dim FieldStart As Integer
        Dim i, j As Integer

        ReDim ConfigSampleFileFields(1)
        FieldStart = 1
        ConfigSampleFileFields(1).LocalStartPosition = 1
        ' Flags are scanned in ascending order, so start positions come out ascending. Flag index
        ' 0 is never read, because a boundary before character 1 adds nothing.
        For i = 1 To UBound(FixedPositionTaken)
            If FixedPositionTaken(i) Then
                FieldStart = FieldStart + 1
                ReDim Preserve ConfigSampleFileFields(FieldStart)
                ConfigSampleFileFields(FieldStart).LocalStartPosition = i + 1
            End If
        Next i

        ' Example: flags at 4 and 7 give columns starting at 1, 5 and 8, with lengths 4 and 3.
        ' Every column but the last is named from its first to its last character.
        For i = 1 To UBound(ConfigSampleFileFields)
            With ConfigSampleFileFields(i)
                If i <> UBound(ConfigSampleFileFields) Then
                    ' & binds looser than -, so the end character is the next column's start minus
                    ' one, and the parts are joined with TextConstants.HyphenSpacer.
                    .LocalFieldName = "COLUMNS " & .LocalStartPosition & TextConstants.HyphenSpacer & ConfigSampleFileFields(i + 1).LocalStartPosition - 1
                    .LocalFieldLength = ConfigSampleFileFields(i + 1).LocalStartPosition - .LocalStartPosition
                Else
                    ' The last column runs to the end of the line, and 100 is used as its read
                    ' length.
                    .LocalFieldName = "COLUMNS " & .LocalStartPosition & " - END"
                    .LocalFieldLength = 100
                End If
            End With
        Next i

    End Sub

    ''' <summary>
    ''' Opens an empty antibiotic slot at the selected drug's number, moving that drug and all later
    ''' ones up by one and adding one or two rows at the end to hold them.
    ''' </summary>
    Private Sub InsertAntibiotic()
        Dim IXinListView As Integer
        Dim ThisAbxNumber As Integer
        Dim LListIndex As Integer
        Dim InsDelAbxNumber As Integer
        Dim DrugResultField As String
        Dim DrugName As String
        Dim ThisAbxResultField As Boolean

        ' The array grows before the selected row is resolved, so the loop below always has a free
        ' top slot to copy into.
        ReDim Preserve ImportFileDrugs(UBound(ImportFileDrugs) + 1)

        With lvCalnevioFields
            LListIndex = .Items.IndexOf(.SelectedItems(0)) + 1
            InsDelAbxNumber = GetAntibioticNumber(LListIndex, ThisAbxResultField)
            If BaclinkConfig.ImportFile.VariableSequence Then
                ' Blank placeholder rows are added at the end; the loop below fills in the text of
                ' every shifted row, including these.
                .Items.Add("")
                .Items.Add("")
            Else
                .Items.Add("")
            End If

            ' Example: with drugs 1 to 3, inserting at 2 resizes to 4, copies 3 into 4 and 2 into
            ' 3, and then clears slot 2. When the loop ends, ThisAbxNumber equals InsDelAbxNumber,
            ' and the code below uses it as the inserted drug's number.
            For ThisAbxNumber = UBound(ImportFileDrugs) To InsDelAbxNumber + 1 Step -1
                With ImportFileDrugs
                    .SetValue(.GetValue(ThisAbxNumber - 1), ThisAbxNumber)
                    DrugResultField = ImportFileDrugs(ThisAbxNumber).DrugResultField
                    DrugName = ImportFileDrugs(ThisAbxNumber).DrugNameField
                End With
                If DrugResultField = "" Then DrugResultField = "<" & TorroTec_Resources.None & ">"
                If DrugName = "" Then DrugName = "<" & TorroTec_Resources.None & ">"
                If BaclinkConfig.ImportFile.VariableSequence Then
                    ' Name row of drug n is item m_FirstAntibioticField + 2n - 3 and its result
                    ' row is the next item. With 13 and n 2 these are items 14 and 15, the same
                    ' positions DeleteAntibiotic uses.
                    IXinListView = m_FirstAntibioticField + (2 * ThisAbxNumber) - 3
                    .Items.Item(IXinListView).Text =
                        MakeAntibioticDisplayName(ThisAbxNumber, "ABXNAME") & " = " & DrugName
                    IXinListView = m_FirstAntibioticField + (2 * ThisAbxNumber) - 2
                    .Items.Item(IXinListView).Text =
                        MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & DrugResultField
                Else
                    ' Single-row layout: drug n is item m_FirstAntibioticField + n - 2.
                    IXinListView = m_FirstAntibioticField + ThisAbxNumber - 2
                    .Items.Item(IXinListView).Text =
                        MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & DrugResultField
                End If
            Next ThisAbxNumber

            ' The inserted slot starts empty, with its method not defined (-1).
            With ImportFileDrugs(InsDelAbxNumber)
                .DrugNameField = ""
                .DrugResultField = ""
                .DrugTestMethod = -1    ' Not defined
                .DrugCalnevioCode = ""
                .DrugCalnevioPotency = ""
            End With
            If BaclinkConfig.ImportFile.VariableSequence Then
                ' The selected row may be the pair's result row, in which case its name row is one
                ' above, or the name row, with the result row below. Both rows of the pair are
                ' relabelled either way.
                If ThisAbxResultField Then
                    .Items.Item(LListIndex - 2).Text =
                        MakeAntibioticDisplayName(ThisAbxNumber, "ABXNAME") & " = " & "<" & TorroTec_Resources.None & ">"
                    .Items.Item(LListIndex - 1).Text =
                        MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & "<" & TorroTec_Resources.None & ">"
                Else
                    .Items.Item(LListIndex - 1).Text =
                        MakeAntibioticDisplayName(ThisAbxNumber, "ABXNAME") & " = " & "<" & TorroTec_Resources.None & ">"
                    .Items.Item(LListIndex).Text =
                        MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & "<" & TorroTec_Resources.None & ">"
                End If
            Else
                .Items.Item(LListIndex - 1).Text =
                    MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & "<" & TorroTec_Resources.None & ">"
            End If
            ' Keeps the newly inserted row selected so Define or matching can follow at once.
            .Items(LListIndex - 1).Selected = True
        End With
    End Sub
	''' <summary>
	''' Fills lstLocalFields with one line per sample column, "name = value". Item 0 is the "none of
	''' the below" entry and item i matches ConfigSampleFileFields(i); MatchDataFields relies on
	''' that one-to-one indexing. Columns past the end of the record's values are listed with
	''' nothing after the equals sign.
	''' </summary>
	Private Sub DisplayLocalFieldList(ByRef locSampleValues() As String)
		Dim i As Integer
		Dim temp As String
		Dim TextInBox As String

		With lstLocalFields
			.Items.Clear()

			'The first item in the box is None of the below
			.Items.Add("<" & TorroTec_Resources.NoneOfTheBelow & ">")

			'Then add the fields
			For i = 1 To UBound(ConfigSampleFileFields)
				If i <= UBound(locSampleValues) Then
					.Items.Add(ConfigSampleFileFields(i).LocalFieldName & " = " & locSampleValues(i))
				Else
					.Items.Add(ConfigSampleFileFields(i).LocalFieldName & " = " & temp)
				End If
			Next
		End With
	End Sub
    ''' <summary>
    ''' Asks for a sample file, works out its columns in a way that depends on the import format,
    ''' prepares text reading or caches the first rows, and shows the first record. It returns False
    ''' if the user cancels, the file is missing, the sheet choice is cancelled, the conversion is
    ''' cancelled or the sheet is not found.
    ''' </summary>
    Private Function LoadSampleFile(
                                    ByRef locSampleFilePath As String,
                                    ByRef locSampleFileName As String,
                                    ByRef locSampleTableName As String
    ) As Boolean

        Dim Cancelled As Boolean
        Dim IsCsv As Boolean
        Dim ConvertedFileName As String
        Dim FilePath As String
        Dim SampleCsvRecord As String
        Dim SampleValues() As String
        Dim ConvertedSampleFile As String
        Dim TempFileList As String
        Dim FileCount As Integer
        Dim i As Integer

        ' Clears the cached rows so Next starts again from the first row of the new file.
        CurrentRowIndex = -1
        FirstFewRows.Clear()
        SampleCsvRecord = ""

        'Ask for the file name
        locSampleFilePath = BaclinkConfig.ImportFile.DataFileLocation
        If locSampleFilePath = "" Then locSampleFilePath = UsePath(ApplicationDataPath)

        ' Create a filter
        Dim FileFilter As String = String.Empty
        ' A configured name containing * is used as the filter pattern as it stands. Otherwise
        ' only its extension is used, so "results.csv" gives "*.csv". An all-files entry is always
        ' added last.
        If BaclinkConfig.ImportFile.DataFileName.Contains("*") Then
            FileFilter = String.Format("{0} ({1})|{1}|", TorroTec_Resources.DataFiles, BaclinkConfig.ImportFile.DataFileName.Trim)
        Else
            Dim Extension As String = System.IO.Path.GetExtension(BaclinkConfig.ImportFile.DataFileName)
            If Not String.IsNullOrEmpty(Extension) Then
                FileFilter = String.Format("{0} (*{1})|*{1}|", TorroTec_Resources.DataFiles, Extension)
            End If
        End If
        FileFilter += String.Format("{0} (*.*)|*.*", TorroTec_Resources.AllFiles)

        ' The wait cursor is restored in Finally even if the dialog throws.
        Try
            Me.Cursor = Cursors.WaitCursor
            FileOpenDialog(locSampleFilePath, locSampleFileName, BaclinkConfig.ImportFile.DataFileLocation, FileFilter, Cancelled)
        Finally
            Me.Cursor = Cursors.Arrow
        End Try

        If Cancelled Then
            LoadSampleFile = False
            Exit Function
        End If

        ' In batch mode the missing-file message is suppressed, but the load still fails.
        If Not FileExists(locSampleFilePath, locSampleFileName, False, True) Then
            If Not BatchMode Then MsgBox(locSampleFileName & vbCr & vbCr & TorroTec_Resources.TheFileWasNotFound)
            LoadSampleFile = False
            Exit Function
        End If

        ' The flag is reset here so that the check below reacts only to a cancel raised during
        ' this load.
        SystemCancelConversion = False
        ConvertedSampleFile = ""

        ' Decides what the text reader will open. Database formats need no reader. Spreadsheet
        ' formats choose a sheet: a single sheet is taken at once and several sheets bring up a
        ' prompt. Vitek_Observa files are converted into a "CR_" copy in the application folder,
        ' and every other format is read in place.
        Select Case BaclinkConfig.ImportFile.FileFormat

            Case BacLinkInputFileFormats.dBASE,
                 BacLinkInputFileFormats.Access,
                 BacLinkInputFileFormats.NARMS
                ' Do nothing...

            Case BacLinkInputFileFormats.Excel,
                 BacLinkInputFileFormats.QUARIVAN_Excel,
                 BacLinkInputFileFormats.ALIS,
                 BacLinkInputFileFormats.PrilaLia_Excel,
                 BacLinkInputFileFormats.SILAB
                Dim tableNames As List(Of String) = ExcelLibrary.GetTableNames(locSampleFilePath, locSampleFileName)

                ' With no sheet names at all, DataTableName is left as it was; the sheet check
                ' further down then rejects the file if that name is not in the workbook.
                If tableNames.Count <= 0 Then
                ElseIf tableNames.Count = 1 Then
                    BaclinkConfig.ImportFile.DataTableName = DatabaseHelper.NullSafeString(tableNames.FirstOrDefault)
                Else
                    Using dlgWhichSheet As New ExcelSheetSelection(tableNames, BaclinkConfig.ImportFile.DataTableName)
                        Select Case FormHelper.ShowModalChild(Me, dlgWhichSheet, False, FormStartPosition.CenterParent)
                            Case System.Windows.Forms.DialogResult.OK
                                BaclinkConfig.ImportFile.DataTableName = dlgWhichSheet.RetrieveFormOptions
                            Case Else
                                Return False
                        End Select
                    End Using
                End If

            Case BacLinkInputFileFormats.Vitek_Observa

                ConvertedFileName = "CR_" & locSampleFileName

                ConvertFile_CarriageReturns(
                    locSampleFilePath,
                    locSampleFileName,
                    ApplicationPath,
                    ConvertedFileName
                )

                'Nothing is adjusted at this point (see LoadDataFile)
                'It is assumed that the file has at least as many fields as the sample file
                ConvertedSampleFile = ApplicationPath & ConvertedFileName

            Case Else
                ConvertedSampleFile = locSampleFilePath & locSampleFileName

        End Select

        'Use a default local file structure (didn't ask the user about it)
        ReDim ConfigSampleFileFields(0)

        If SystemCancelConversion Then
            LoadSampleFile = False
            Exit Function
        End If

        ' Only text-based formats set ConvertedSampleFile, so database and spreadsheet loads never
        ' create a reader.
        If Not String.IsNullOrEmpty(ConvertedSampleFile) Then
            SampleTextFileReader = New FileIO.TextFieldParser(ConvertedSampleFile, Encoding.GetEncoding(BaclinkConfig.ImportFile.CodePage)) With {.HasFieldsEnclosedInQuotes = True}
            If BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.TextFixedColumns Then
                SampleTextFileReader.TextFieldType = FileIO.FieldType.FixedWidth
            Else
                SampleTextFileReader.TextFieldType = FileIO.FieldType.Delimited
                SampleTextFileReader.SetDelimiters(BaclinkConfig.ImportFile.FieldDelimiter)
            End If
        End If

        ' For delimited files with a header, blank lines are skipped and the first non-blank line
        ' is parsed as the column names. Because that line is consumed here, ReadNextRecord starts
        ' on the first data line. Without a header, ReadNextRecord names the columns from the
        ' width of each record.
        If BacLinkInputFileFormats.DelimitedFormats.Contains(BaclinkConfig.ImportFile.FileFormat) Then
            If BaclinkConfig.ImportFile.Header Then
                While Not SampleTextFileReader.EndOfData
                    SampleCsvRecord = SampleTextFileReader.ReadLine
                    If Trim(SampleCsvRecord) <> "" Then Exit While
                End While

                ReDim SampleValues(0)
                IsCsv = (BaclinkConfig.ImportFile.FieldDelimiter = ",")
                ParseDelimitedLine(SampleCsvRecord, BaclinkConfig.ImportFile.FieldDelimiter, IsCsv, 0, SampleValues, 0, True)
                ' The column list gets the same upper bound as the parsed values, so column i
                ' takes name i. An empty header cell becomes "FIELD i".
                ReDim ConfigSampleFileFields(UBound(SampleValues))

                FileCount = UBound(ConfigSampleFileFields)
                For i = 1 To FileCount
                    If SampleValues(i) = "" Then SampleValues(i) = "FIELD " & CStr(i)
                    ConfigSampleFileFields(i).LocalFieldName = SampleValues(i)
                Next
            End If
        Else

            Select Case BaclinkConfig.ImportFile.FileFormat

                ' Fixed-width columns come from the positions already saved in the configuration,
                ' not from the file's content.
                Case BacLinkInputFileFormats.TextFixedColumns
                    'Read a field position from each line on an interval of the file
                    ReDim FixedPositionTaken(0)
                    ReDim ConfigSampleFileFields(0)

                    DetermineFixedPositions()
                    GetFixedFieldsFromPositions()

                Case BacLinkInputFileFormats.Vitek_Observa

                    ' The Vitek_Observa heading line gives the column names, parsed with the
                    ' configured delimiter in the same way as a delimited header.
                    SampleCsvRecord = GetVitekObservaHeading(SampleTextFileReader, Encoding.GetEncoding(BaclinkConfig.ImportFile.CodePage), String.Empty, 0L)
                    ReDim SampleValues(0)
                    IsCsv = (BaclinkConfig.ImportFile.FieldDelimiter = ",")
                    ParseDelimitedLine(SampleCsvRecord, BaclinkConfig.ImportFile.FieldDelimiter, IsCsv, 0, SampleValues, 0, True)
                    ReDim ConfigSampleFileFields(UBound(SampleValues))
                    FileCount = UBound(ConfigSampleFileFields)
                    For i = 1 To FileCount
                        If SampleValues(i) = "" Then SampleValues(i) = "FIELD " & CStr(i)
                        ConfigSampleFileFields(i).LocalFieldName = SampleValues(i)
                    Next

                ' Reads up to MaxRows records into the cache, then copies field names from the
                ' reader's field list by index.
                Case BacLinkInputFileFormats.dBASE
                    Using dataReader As New TorroTec.dBASE_Library.Reader(String.Concat(locSampleFilePath, locSampleFileName), WindowsSystemDefaultOemEncoding(BaclinkConfig.CountryCode), Nothing, False, False, Nothing)
                        Dim index As Integer = 0
                        Dim record As Dictionary(Of String, Object) = dataReader.GetNextRecord(True, Nothing, False)
                        While index < MaxRows AndAlso record IsNot Nothing
                            index += 1
                            FirstFewRows.Add(record)
                            record = dataReader.GetNextRecord(True, Nothing, False)
                        End While

                        ReDim ConfigSampleFileFields(dataReader.Fields.Count - 1)
                        For fieldNumber As Integer = 1 To dataReader.Fields.Count - 1
                            ConfigSampleFileFields(fieldNumber).LocalFieldName = dataReader.Fields(fieldNumber).dbName
                        Next
                    End Using

                ' The schema restriction array is catalog, schema, table, column, so only columns
                ' of the configured table come back. Schema column 6 is the ordinal position,
                ' which starts at 1, and column 3 is the column name, so each name lands at its
                ' 1-based slot.
                Case BacLinkInputFileFormats.Access,
                     BacLinkInputFileFormats.NARMS

                    Dim fieldInfoRestrictions As String() = New String() {Nothing, Nothing, BaclinkConfig.ImportFile.DataTableName, Nothing}
                    Using accessConnection As New OleDbConnection(DatabaseHelper.GetConnectionString(String.Concat(locSampleFilePath, locSampleFileName), False))
                        accessConnection.Open()
                        Using fieldInfo As DataTable = accessConnection.GetSchema(OleDbMetaDataCollectionNames.Columns, fieldInfoRestrictions)
                            ReDim ConfigSampleFileFields(fieldInfo.Rows.Count)
                            For fieldIndex As Integer = 0 To fieldInfo.Rows.Count - 1
                                ' Actually Fields start with 1, however 0 will be used for comparison if Not defined
                                ConfigSampleFileFields(CInt(DatabaseHelper.NullSafeLong(fieldInfo.Rows(fieldIndex)(6), 0L))).LocalFieldName = DatabaseHelper.NullSafeString(fieldInfo.Rows(fieldIndex)(3))
                            Next

                            ' Doubling ] keeps a table name that contains ] inside the bracket
                            ' quoting. TOP limits the query to MaxRows rows.
                            Dim quotedTableName As String = Replace(BaclinkConfig.ImportFile.DataTableName, "]", "]]")
                            Dim commandText As String = $"SELECT TOP {MaxRows} * FROM [{quotedTableName}]" ' Get first records
                            Using accessCommand As New OleDbCommand(commandText, accessConnection)
                                Using accessReader As OleDbDataReader = accessCommand.ExecuteReader()
                                    While accessReader.Read()
                                        Dim row As New Dictionary(Of String, Object)
                                        For Each fieldInfoRow As DataRow In fieldInfo.Rows
                                            ' index 3 == DB Column name
                                            Dim columnName As String = DatabaseHelper.NullSafeString(fieldInfoRow(3))
                                            ' Each cached row is keyed by the schema's column
                                            ' names, the same names stored in
                                            ' ConfigSampleFileFields, which is how ReadNextRecord
                                            ' finds them.
                                            row(columnName) = accessReader(columnName)
                                        Next

                                        FirstFewRows.Add(row)
                                    End While
                                End Using
                            End Using
                        End Using
                    End Using

                Case BacLinkInputFileFormats.Excel,
                     BacLinkInputFileFormats.QUARIVAN_Excel,
                     BacLinkInputFileFormats.ALIS,
                     BacLinkInputFileFormats.PrilaLia_Excel,
                     BacLinkInputFileFormats.SILAB
                    'From a spreadsheet

                    Enabled = False
                    Me.Cursor = Cursors.WaitCursor
                    Try
                        ' Are any field names defined?  If so, read them now
                        Dim allTableNames As List(Of String) = ExcelLibrary.GetTableNames(locSampleFilePath, locSampleFileName)
                        Dim columnsNeedingDateFormats As New Dictionary(Of String, String())
                        If Not allTableNames.Contains(BaclinkConfig.ImportFile.DataTableName) Then
                            If Not BatchMode Then MessageBox.Show(TorroTec_Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile)
                            Return False
                        End If
                        ' With a header, the column names are read starting at the configured
                        ' start column and row, and stored trimmed at slots 1 and up.
                        If BaclinkConfig.ImportFile.Header Then
                            Dim fieldNames As List(Of String) = ExcelLibrary.GetFieldNames(
                                locSampleFilePath,
                                locSampleFileName,
                                BaclinkConfig.ImportFile.DataTableName,
                                BaclinkConfig.ImportFile.ExcelStartColumn,
                                BaclinkConfig.ImportFile.ExcelStartRow
                            )
                            ReDim ConfigSampleFileFields(fieldNames.Count)
                            For fieldIndex As Integer = 0 To fieldNames.Count - 1
                                ConfigSampleFileFields(fieldIndex + 1).LocalFieldName = fieldNames(fieldIndex).Trim
                            Next
                            ' Find date columns and note what the date format is
                            For fieldIndex As Integer = 0 To fieldNames.Count - 1
                                Dim columnName As String = fieldNames(fieldIndex).Trim
                                For search As Integer = 1 To BacLinkFields.Count - 1
                                    If StringComparer.InvariantCultureIgnoreCase.Equals(BacLinkFields(search).ImportField.LocalFieldName, columnName) AndAlso BacLinkFields(search).ExportField.dbType = "DATE" Then
                                        columnsNeedingDateFormats.Add(columnName, BacLinkFields(search).ImportField.DateField.DateFormat.ExpandDateFormat)
                                        Exit For
                                    End If
                                Next
                            Next
                            ' If the start cell allows it, rows are read through OLE DB until
                            ' MaxRows have been collected; otherwise the workbook is opened
                            ' through Excel automation.
                            If ExcelLibrary.IsOleDbCompatible(BaclinkConfig.ImportFile.ExcelStartColumn, BaclinkConfig.ImportFile.ExcelStartRow) Then
                                Dim commandText As String
                                Using excelConnection As New OleDbConnection(ExcelLibrary.GetConnectionString(String.Concat(locSampleFilePath, locSampleFileName)))
                                    excelConnection.Open()
                                    Dim quotedSheetName As String = Replace(BaclinkConfig.ImportFile.DataTableName, "]", "]]")
                                    ' Through OLE DB, a worksheet is addressed as the bracketed
                                    ' sheet name followed by $.
                                    commandText = $"SELECT * FROM [{quotedSheetName}$]"
                                    Using excelCommand As New OleDbCommand(commandText, excelConnection)
                                        Using excelReader As OleDbDataReader = excelCommand.ExecuteReader
                                            While excelReader.Read AndAlso FirstFewRows.Count < MaxRows
                                                Dim row As New Dictionary(Of String, Object)
                                                For fieldIndex As Integer = 0 To fieldNames.Count - 1
                                                    Dim columnName As String = fieldNames(fieldIndex)
                                                    Dim value As Object = excelReader(columnName)
                                                    If columnsNeedingDateFormats.ContainsKey(columnName) Then
                                                        value = ConvertDateToString(value, columnsNeedingDateFormats(columnName).Last)
                                                    End If
                                                    row.Add(columnName, value)
                                                Next

                                                FirstFewRows.Add(row)
                                            End While
                                        End Using
                                    End Using
                                End Using

                            Else
                                ' The workbook is opened read-only (the third argument of
                                ' Workbooks.Open). Each sheet object is released right after its
                                ' name is read, and the search stops at the first sheet whose name
                                ' matches exactly.
                                Dim xlsDataFile As Microsoft.Office.Interop.Excel.Workbook = Nothing
                                Dim xlsWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
                                Try
                                    xlsDataFile = ExcelLibrary.ExcelApplicationInstance.Workbooks.Open(String.Concat(locSampleFilePath, locSampleFileName), , True)

                                    Dim sheetIndex As Integer = 0
                                    For sheet As Integer = 1 To xlsDataFile.Sheets.Count
                                        Dim excelTable As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(xlsDataFile.Sheets(sheet), Microsoft.Office.Interop.Excel.Worksheet)
                                        Dim name As String = excelTable.Name
                                        COM_Library.ReleaseComObject(excelTable)
                                        If name = BaclinkConfig.ImportFile.DataTableName Then
                                            sheetIndex = sheet
                                            Exit For
                                        End If
                                    Next

                                    If Not sheetIndex = 0 Then
                                        xlsWorksheet = DirectCast(xlsDataFile.Worksheets(sheetIndex), Microsoft.Office.Interop.Excel.Worksheet)

                                        ' The range runs from the configured start cell to the
                                        ' last used column, on row min(MaxRows + start row, used
                                        ' rows). For example, start row 1 and 50 used rows give
                                        ' row 11: the header plus 10 data rows.
                                        Dim firstCellOfData As String = $"{BaclinkConfig.ImportFile.ExcelStartColumn}{BaclinkConfig.ImportFile.ExcelStartRow.ToInvariant}"
                                        Dim totalColumns As Integer = xlsWorksheet.UsedRange.Columns.Count
                                        Dim totalRows As Integer = xlsWorksheet.UsedRange.Rows.Count
                                        Dim lastColumn As String = ExcelLibrary.GetExcelColumnName(totalColumns)
                                        Dim lastCellOfPreFetch = $"{lastColumn}{Math.Min(MaxRows + BaclinkConfig.ImportFile.ExcelStartRow, totalRows).ToInvariant()}" ' Get first records
                                        Dim cells(,) As Object = DirectCast(xlsWorksheet.Range(firstCellOfData, lastCellOfPreFetch).Value, Object(,))
                                        ' Range.Value returns a 1-based array, and row 1 is the
                                        ' header, so data starts at row 2. Column c of the array
                                        ' belongs to field name c - 1.
                                        For row As Integer = 2 To cells.GetLength(0)
                                            Dim record As New Dictionary(Of String, Object)
                                            For column As Integer = 0 To fieldNames.Count - 1 ' note offset. This is due to file structure being read from the database (starts at 1)
                                                Dim columnName As String = fieldNames(column)
                                                Dim value As Object = cells(row, column + 1)
                                                If columnsNeedingDateFormats.ContainsKey(columnName) Then
                                                    value = ConvertDateToString(value, columnsNeedingDateFormats(columnName).Last)
                                                End If

                                                record.Add(columnName, value)
                                            Next

                                            FirstFewRows.Add(record)
                                        Next
                                    End If
                                Finally
                                    ' The COM objects are released and Excel is cleaned up whether
                                    ' or not reading succeeded; releasing a worksheet that was
                                    ' never found is also done here.
                                    COM_Library.ReleaseComObject(xlsWorksheet)
                                    COM_Library.ReleaseComObject(xlsDataFile)
                                    ExcelLibrary.CleanupExcel()
                                End Try
                            End If


                        Else
                            ' Without a header, columns are numbered from the start column. With 8
                            ' used columns and start column C (column 3), 8 - 3 + 1 = 6 columns
                            ' are named FIELD 1 to FIELD 6.
                            Dim xlsDataFile As Microsoft.Office.Interop.Excel.Workbook = Nothing
                            Dim xlsWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
                            Try
                                xlsDataFile = ExcelLibrary.ExcelApplicationInstance.Workbooks.Open(String.Concat(locSampleFilePath, locSampleFileName), , True)
                                Dim sheetIndex As Integer = 0
                                For sheet As Integer = 1 To xlsDataFile.Sheets.Count
                                    Dim excelTable As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(xlsDataFile.Sheets(sheet), Microsoft.Office.Interop.Excel.Worksheet)
                                    Dim name As String = excelTable.Name
                                    COM_Library.ReleaseComObject(excelTable)
                                    If name = BaclinkConfig.ImportFile.DataTableName Then
                                        sheetIndex = sheet
                                        Exit For
                                    End If
                                Next

                                If Not sheetIndex = 0 Then
                                    xlsWorksheet = DirectCast(xlsDataFile.Worksheets(sheetIndex), Microsoft.Office.Interop.Excel.Worksheet)
                                    ' No field names defined. Find date columns from BacLink field name "Field [n]"
                                    For columnNumber As Integer = 1 To xlsWorksheet.UsedRange.Columns.Count - ExcelLibrary.GetExcelColumnNumber(BaclinkConfig.ImportFile.ExcelStartColumn) + 1
                                        Dim columnName As String = $"FIELD {columnNumber.ToInvariant}"
                                        For search As Integer = 1 To BacLinkFields.Count - 1
                                            ' Date conversion here applies to a generated "FIELD
                                            ' n" name that an existing mapping uses with a DATE
                                            ' export type; the first matching field decides.
                                            If StringComparer.InvariantCultureIgnoreCase.Equals(BacLinkFields(search).ImportField.LocalFieldName, columnName) Then
                                                ' Found column name
                                                If BacLinkFields(search).ExportField.dbType = "DATE" Then
                                                    columnsNeedingDateFormats.Add(columnName, BacLinkFields(search).ImportField.DateField.DateFormat.ExpandDateFormat)
                                                Else
                                                    ' column name already added or not a date column
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    Next

                                    Dim firstCellOfData As String = $"{BaclinkConfig.ImportFile.ExcelStartColumn}{BaclinkConfig.ImportFile.ExcelStartRow.ToInvariant}"
                                    Dim totalColumns As Integer = xlsWorksheet.UsedRange.Columns.Count
                                    Dim totalRows As Integer = xlsWorksheet.UsedRange.Rows.Count
                                    Dim lastColumn As String = ExcelLibrary.GetExcelColumnName(totalColumns)
                                    Dim lastCellOfPreFetch = $"{lastColumn}{Math.Min(MaxRows + BaclinkConfig.ImportFile.ExcelStartRow, totalRows).ToInvariant()}" ' Get first records
                                    Dim cells(,) As Object = DirectCast(xlsWorksheet.Range(firstCellOfData, lastCellOfPreFetch).Value, Object(,))

                                    ' There is no header row, so every row of the array is data,
                                    ' starting at row 1.
                                    For row As Integer = 1 To cells.GetLength(0)
                                        Dim record As New Dictionary(Of String, Object)
                                        For column As Integer = 1 To cells.GetLength(1)
                                            Dim columnName As String = $"FIELD {column.ToInvariant}"
                                            Dim value As Object = cells(row, column)
                                            If columnsNeedingDateFormats.ContainsKey(columnName) Then
                                                value = ConvertDateToString(value, columnsNeedingDateFormats(columnName).Last)
                                            End If

                                            record.Add(columnName, value)
                                        Next

                                        FirstFewRows.Add(record)
                                    Next
                                End If
                            Finally
                                COM_Library.ReleaseComObject(xlsWorksheet)
                                COM_Library.ReleaseComObject(xlsDataFile)
                                ExcelLibrary.CleanupExcel()
                            End Try
                        End If
                    Finally
                        Me.Cursor = Cursors.Arrow
                        Enabled = True
                    End Try

            End Select

        End If

        ' The loaded-file controls are shown before the first record is displayed into them.
        AdjustLocalFrame(True)

        ' Its result is ignored; with no rows, the column list simply shows no values.
        ReadNextRecord()

        LoadSampleFile = True
    End Function

    ''' <summary>
    ''' Builds the row label for a drug: the translated "name" or "result" caption with the drug
    ''' number, followed by code/potency and method as the file format calls for. For example, code
    ''' "XYZ", potency "30" and method -1 in a fixed-sequence, single-method file give "&lt;result
    ''' caption&gt; 3 (XYZ30)".
    ''' </summary>
    Private Function MakeAntibioticDisplayName(
                                               ByRef TheAntibioticNumber As Integer,
                                               ByRef TheNameOrResult As String) As String

        On Error GoTo ProcError

        ' The label text is looked up by the enum value. Values below DiskDiffusion, such as the
        ' -1 for not defined, show the translated "undefined" instead.
        Dim TestCode(2) As String
        TestCode(Drug.TestCodes.DiskDiffusion) = "DISK"
        TestCode(Drug.TestCodes.MIC) = "MIC"
        TestCode(Drug.TestCodes.Etest) = "ETEST"

        Dim MainPart As String
        Dim PotencyPart As String
        Dim Potency As String
        Dim TestMethod As Integer
        Dim TestMethodName As String

        If TheNameOrResult = "ABXNAME" Then
            MainPart = TorroTec_Resources.AntibioticName & " " & TheAntibioticNumber
        Else
            MainPart = TorroTec_Resources.AntibioticResult & " " & TheAntibioticNumber
        End If

        With ImportFileDrugs(TheAntibioticNumber)
            TestMethod = .DrugTestMethod
            If TestMethod >= Drug.TestCodes.DiskDiffusion Then
                TestMethodName = TestCode(TestMethod)
            Else
                TestMethodName = TorroTec_Resources.Undefined
            End If
            If Not .DrugCalnevioCode = "" Then
                ' Same rule as the clash key in DefineAntibiotic: potency is shown only when the
                ' method is not above zero.
                If TestMethod > 0 Then
                    PotencyPart = .DrugCalnevioCode
                Else
                    PotencyPart = .DrugCalnevioCode & .DrugCalnevioPotency
                End If
            Else
                PotencyPart = TorroTec_Resources.Undefined
            End If
        End With
        With BaclinkConfig.ImportFile
            ' Variable-sequence name rows carry no extra detail, and their result rows show the
            ' method only for multi-method files. Fixed-sequence rows always show code and
            ' potency, plus the method when several methods share a line.
            If .VariableSequence Then
                If TheNameOrResult = "ABXNAME" Then
                    MakeAntibioticDisplayName = MainPart
                Else
                    If .MultipleMethodsPerLine Then
                        MakeAntibioticDisplayName = MainPart & " (" & TestMethodName & ")"
                    Else
                        MakeAntibioticDisplayName = MainPart
                    End If
                End If
            Else
                If .MultipleMethodsPerLine Then
                    MakeAntibioticDisplayName = MainPart & " (" & PotencyPart & "-" & TestMethodName & ")"
                Else
                    MakeAntibioticDisplayName = MainPart & " (" & PotencyPart & ")"
                End If
            End If
        End With
        Exit Function

' On error the handler reports it and the function returns Nothing, which callers' string
' concatenation treats as an empty string.
ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "MakeAntibioticDisplayName", MODULE_NAME, False, False)
        Exit Function
        Resume

    End Function

    ''' <summary>
    ''' Stores the pairing of the selected CALNEVIO row with either the selected sample field or the
    ''' fixed value, then rewrites the row's text.
    ''' </summary>
    Private Sub MatchDataFields()
        Dim BacLinkFieldNumber As Integer
        Dim AntibioticNumber As Integer
        Dim SelectedImportField As String = String.Empty

        Dim OriginalDateFormat As String = String.Empty
        Dim SelectedDateFormat As String = String.Empty

        Dim ExportColumnText As String = String.Empty
        Dim ImportColumnText As String = String.Empty

        Dim selectedItem As ListViewItem
        Dim ThisAbxNumber As Integer
        Dim ExportColNumber As Integer
        Dim ThisAbxResultField As Boolean

        On Error GoTo ProcError
        ' Does nothing when no row is selected.
        If lvCalnevioFields.SelectedItems.Count = 0 Then Exit Sub

        selectedItem = lvCalnevioFields.SelectedItems(0)

        'What field number is highlighted?
        BacLinkFieldNumber = lvCalnevioFields.SelectedIndices(0) + 1

        ' A non-empty fixed value wins over the list selection. Selecting a column clears the box,
        ' and entering the box clears the list selection, so normally only one of them is set.
        If txtFixedValue.Text <> "" Then
            ImportColumnText = Trim(txtFixedValue.Text)
        Else
            ' Index 0 ("none of the below") and -1 (no selection) both give an empty name, which
            ' removes the mapping. Index i maps to ConfigSampleFileFields(i).
            If lstLocalFields.SelectedIndex > 0 Then
                SelectedImportField = ConfigSampleFileFields(lstLocalFields.SelectedIndex).LocalFieldName
            Else
                SelectedImportField = ""
            End If
        End If

        Select Case BacLinkFieldNumber

            'If a BacLink field is selected...
            Case 1 To m_NumNormalCalnevioFieldsDisplay
                'Find the BacLink field index number
                ExportColNumber = CInt(Val(selectedItem.Tag))

                ' A date field takes the upper-cased format from the combo. Specimen date and
                ' birth date formats are also copied into the matching BaclinkConfig settings, and
                ' the format is added to the row text in parentheses.
                If BacLinkFields(ExportColNumber).ExportField.dbType = "DATE" Then
                    SelectedDateFormat = UCase(Trim(cmbDateFormats.Text))
                    BacLinkFields(ExportColNumber).ImportField.DateField.DateFormat = SelectedDateFormat
                    Select Case BacLinkFields(ExportColNumber).ExportField.dbName
                        Case CommonFields.Specimen.SpecimenDate
                            BaclinkConfig.SpecimenDate.DateFormat = SelectedDateFormat
                        Case CommonFields.Origin.DateOfBirth
                            BaclinkConfig.BirthDate.DateFormat = SelectedDateFormat
                    End Select
                    SelectedDateFormat = " (" & SelectedDateFormat & ")"
                End If

                ExportColumnText = DynamicTranslator.DataField(BacLinkFields(ExportColNumber).ImportField.CalnevioDescription)

                ' Mapping to a column clears any fixed value. For fixed-width files, the start and
                ' length are recovered from the "COLUMNS a - b" name through the ByRef arguments,
                ' which is what DetermineFixedPositions reads next time.
                If ImportColumnText = "" Then
                    BacLinkFields(ExportColNumber).ImportField.LocalFixedValue = ""
                    BacLinkFields(ExportColNumber).ImportField.LocalFieldName = SelectedImportField
                    If BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.TextFixedColumns Then
                        GetFixedColumnStartAndLength(BacLinkFields(ExportColNumber).ImportField.LocalFieldName, BacLinkFields(ExportColNumber).ImportField.LocalStartPosition, BacLinkFields(ExportColNumber).ImportField.LocalFieldLength)
                    End If
                Else
                    ' A fixed value clears the column and position, so DetermineFixedPositions
                    ' skips this field.
                    BacLinkFields(ExportColNumber).ImportField.LocalFixedValue = ImportColumnText
                    BacLinkFields(ExportColNumber).ImportField.LocalFieldName = ""
                    BacLinkFields(ExportColNumber).ImportField.LocalStartPosition = 0
                    BacLinkFields(ExportColNumber).ImportField.LocalFieldLength = 0
                End If

            ' Antibiotic rows accept only a column, never a fixed value. A fixed-sequence row is
            ' always a result row; a variable-sequence row sets the name or the result column
            ' depending on which row of the pair is selected.
            Case Else
                ThisAbxNumber = GetAntibioticNumber(BacLinkFieldNumber, ThisAbxResultField)
                If Not BaclinkConfig.ImportFile.VariableSequence Then
                    ImportFileDrugs(ThisAbxNumber).DrugResultField = SelectedImportField
                    ExportColumnText = MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT")
                Else
                    If Not ThisAbxResultField Then
                        ImportFileDrugs(ThisAbxNumber).DrugNameField = SelectedImportField
                        ExportColumnText = MakeAntibioticDisplayName(ThisAbxNumber, "ABXNAME")
                    Else
                        ImportFileDrugs(ThisAbxNumber).DrugResultField = SelectedImportField
                        ExportColumnText = MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT")
                    End If
                End If
        End Select

        ' The row text matches the format DisplayCalnevioFieldList uses: an empty mapping shows
        ' the "none" marker, and a fixed value is shown in single quotes.
        If ImportColumnText = "" Then
            ' Patch 20: simplify display without parentheses
            If SelectedImportField = "" Then SelectedImportField = "<" & TorroTec_Resources.None & ">"
            selectedItem.Text = $"{ExportColumnText}{SelectedDateFormat} = {SelectedImportField}"
        Else
            ' Patch 20: simplify display without parentheses
            selectedItem.Text = $"{ExportColumnText}{SelectedDateFormat} = '{ImportColumnText}'"
        End If

        Exit Sub

' Errors are reported and the procedure ends; any change made before the error remains.
ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "MatchDataFields", MODULE_NAME, False, False)

    End Sub
    ''' <summary>
    ''' Shows the next sample record in lstLocalFields. It returns False only when the cached rows
    ''' are used up or an error is reported; in both cases the list keeps its previous content.
    ''' </summary>
    Private Function ReadNextRecord() As Boolean
        Dim IsCsv As Boolean
        Dim SampleCsvRecord As String = String.Empty
        Dim dummy As String = String.Empty
        Dim Cancel As Boolean
        Dim lngPotentialNewScrollBarMaxVal As Integer
        Dim FileCount As Integer
        Dim ParseFixedLineCopy() As String = New String() {}

        On Error GoTo ProcError
        ' Delimited formats parse the next raw line with the configured delimiter; a comma
        ' delimiter turns on CSV quoting rules.
        If BacLinkInputFileFormats.DelimitedFormats.Contains(BaclinkConfig.ImportFile.FileFormat) Then

            SampleCsvRecord = SampleTextFileReader.ReadLine

            IsCsv = BaclinkConfig.ImportFile.FieldDelimiter = ","
            ParseDelimitedLine(SampleCsvRecord, BaclinkConfig.ImportFile.FieldDelimiter, IsCsv, 0, ParseFixedLineCopy, 0, True)

        Else
            Select Case BaclinkConfig.ImportFile.FileFormat
                ' Fixed-width lines are kept in m_ParseFixedLine so picture clicks can reparse
                ' them. The scrollbar always ends with Maximum 104 and LargeChange 5, whatever
                ' LargeChange was before (100 + L - 1 + 5 - L), so the reachable values are 0 to
                ' 100.
                Case BacLinkInputFileFormats.TextFixedColumns

                    SampleCsvRecord = SampleTextFileReader.ReadLine

                    'Adjust the scroll distance in the horizontal scrollbar
                    picParseFixedLineContainer.Visible = True
                    With hscParseFixedLine
                        .Minimum = 0
                        .Maximum = 100 + .LargeChange - 1
                        .SmallChange = 1
                        lngPotentialNewScrollBarMaxVal = 5 * .SmallChange
                        .Maximum = .Maximum + lngPotentialNewScrollBarMaxVal - .LargeChange
                        .LargeChange = lngPotentialNewScrollBarMaxVal
                    End With
                    m_ParseFixedLine = SampleCsvRecord

                    'Adjust the array of positions to allow for a longer line
                    ReDim Preserve FixedPositionTaken(Len(SampleCsvRecord))

                    ParseFixedRecordAllFields(SampleCsvRecord, ConfigSampleFileFields, ParseFixedLineCopy)
                Case BacLinkInputFileFormats.dBASE,
                     BacLinkInputFileFormats.Access,
                     BacLinkInputFileFormats.NARMS,
                     BacLinkInputFileFormats.Excel,
                     BacLinkInputFileFormats.QUARIVAN_Excel,
                     BacLinkInputFileFormats.ALIS,
                     BacLinkInputFileFormats.PrilaLia_Excel,
                     BacLinkInputFileFormats.SILAB

                    ' Cached formats step through FirstFewRows; after the last row it returns
                    ' False without touching the list.
                    CurrentRowIndex += 1

                    If CurrentRowIndex >= FirstFewRows.Count Then
                        Return False
                    End If
                    Dim row As Dictionary(Of String, Object) = FirstFewRows(CurrentRowIndex)

                    ' Sized to the row's value count so that value i sits at index i and index 0
                    ' is unused. DBNull or a missing key shows as empty, dates use the
                    ' year-month-day format string, and everything else goes through CStr.
                    ReDim ParseFixedLineCopy(FirstFewRows(CurrentRowIndex).Count)
                    If BaclinkConfig.ImportFile.Header Then
                        For i As Integer = 1 To ConfigSampleFileFields.Count - 1
                            Dim key As String = ConfigSampleFileFields(i).LocalFieldName

                            Dim value As Object
                            If row.ContainsKey(key) Then
                                value = row(key)
                            Else
                                value = DBNull.Value
                            End If
                            If TypeOf value Is DBNull Then
                                ParseFixedLineCopy(i) = String.Empty
                            ElseIf TypeOf value Is Date Then
                                Dim dateValue As Date = DirectCast(value, Date)
                                ParseFixedLineCopy(i) = dateValue.ToString(DateFormatStrings.YearMonthDayFormat)
                            Else
                                ParseFixedLineCopy(i) = CStr(value)
                            End If

                        Next
                    Else
                        ' Without a header, the cache keys are the generated "FIELD n" names, so
                        ' they are rebuilt from the index.
                        For i As Integer = 1 To ParseFixedLineCopy.Count - 1
                            Dim key As String = $"FIELD {i.ToInvariant}"

                            Dim value As Object
                            If row.ContainsKey(key) Then
                                value = row(key)
                            Else
                                value = DBNull.Value
                            End If
                            If TypeOf value Is DBNull Then
                                ParseFixedLineCopy(i) = String.Empty
                            ElseIf TypeOf value Is Date Then
                                Dim dateValue As Date = DirectCast(value, Date)
                                ParseFixedLineCopy(i) = dateValue.ToString(DateFormatStrings.YearMonthDayFormat)
                            Else
                                ParseFixedLineCopy(i) = CStr(value)
                            End If

                        Next
                    End If
                Case BacLinkInputFileFormats.Vitek_Observa
                    SampleCsvRecord = SampleTextFileReader.ReadLine

                    IsCsv = BaclinkConfig.ImportFile.FieldDelimiter = ","
                    ParseDelimitedLine(SampleCsvRecord, BaclinkConfig.ImportFile.FieldDelimiter, IsCsv, 0, ParseFixedLineCopy, 0, True)
                Case Else

            End Select
        End If

        ' For files without a header (fixed width aside), the column list is rebuilt from each
        ' record's width and named FIELD 1 to FIELD n, so it can change from one record to the
        ' next. Fixed-width columns stay positional.
        If Not BaclinkConfig.ImportFile.Header Then
            Select Case BaclinkConfig.ImportFile.FileFormat
                Case BacLinkInputFileFormats.TextFixedColumns
                Case Else
                    ReDim ConfigSampleFileFields(UBound(ParseFixedLineCopy))
                    FileCount = UBound(ConfigSampleFileFields)
                    For i As Integer = 1 To FileCount
                        ConfigSampleFileFields(i).LocalFieldName = "FIELD " & LTrim(i.ToInvariant)
                    Next
            End Select
        End If

        DisplayLocalFieldList(ParseFixedLineCopy)
        ReadNextRecord = True
        Exit Function

' Errors are reported and the function returns False.
ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "ReadNextRecord", MODULE_NAME, False, False)
        Exit Function
        Resume
    End Function

#Region "Window Event Procedures"

    ''' <summary>
    ''' Checks the typed or chosen date format when the combo loses focus. The last combo item
    ''' stands for TODAY, matching AdjustDateCombo.
    ''' </summary>
    Private Sub cmbDateFormats_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbDateFormats.Leave
        Dim locTempDateFormat As New Type_ImportDate

        With cmbDateFormats
            Dim DateFormat As String = String.Empty
            If .SelectedIndex = .Items.Count - 1 Then
                DateFormat = "TODAY"
            Else
                DateFormat = Trim(.Text)
            End If

            ' DefineDateFormat fills the temporary structure, and ValidFormat reports whether the
            ' text was accepted.
            DefineDateFormat(DateFormat, locTempDateFormat, False)

            ' Is the date format invalid?
            If Not locTempDateFormat.ValidFormat Then
                ' An invalid format clears the text and sends focus back to the combo so it cannot
                ' be left silently.
                DateFormat = ""
                MsgBox(cmbDateFormats.Text & vbCr & vbCr & TorroTec_Resources.YouHaveNotEnteredAValidDateFormat)
                cmbDateFormats.Focus()
            End If

            ' Put the date format into the text box
            With .Items
                ' TODAY is shown as the last item's text; any other format is shown as entered, or
                ' empty if it was invalid.
                If DateFormat = "TODAY" Then
                    cmbDateFormats.Text = CStr(cmbDateFormats.Items(.Count - 1))
                Else
                    cmbDateFormats.Text = DateFormat
                End If
            End With
        End With
    End Sub

    Private Sub cmdMatchFields_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdMatchFields.Click
        MatchDataFields()
    End Sub

    ''' <summary>
    ''' Sets up the initial state before any sample is loaded. CountDisplayFields must run before
    ''' DisplayCalnevioFieldList, because row positions depend on m_FirstAntibioticField.
    ''' </summary>
    Private Sub frmConfigFields_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        On Error GoTo ProcError

        'Hide all local entry boxes because no file has been selected
        InstructionsSplitContainer.Panel2Collapsed = True

        CountDisplayFields()

        ' Slot 0 stands for no normal field, and passing 0 for the antibiotic gives the buttons
        ' their no-antibiotic state. The date formats are loaded before the first item is
        ' selected.
        AdjustDateCombo(0)
        AdjustAntibioticButtons(0, False)
        LoadDateFormats(cmbDateFormats, False)
        cmbDateFormats.SelectedIndex = 0

        AdjustLocalFrame(False)
        txtFixedValue.Text = ""

        Select Case BaclinkConfig.ImportFile.FileFormat
            ' For fixed-width files the sample line is drawn in a monospaced font, so every
            ' character has the same width; picParseFixedLine_MouseDown depends on that to turn a
            ' click into a character position.
            Case BacLinkInputFileFormats.TextFixedColumns

                ReDim FixedPositionTaken(0)
                ReDim ConfigSampleFileFields(0)
                Dim formGraphics As Graphics = CreateGraphics()
                With picParseFixedLine
                    .Font = New Font("Courier", 14)

                    'Place the scroll bar
                    With hscParseFixedLine
                        .Left = picParseFixedLine.Left
                        .Top = ConvertTwipsToYPixels(formGraphics,
                                                     ConvertPixelsToYTwips(formGraphics, picParseFixedLine.Top) +
                                                     ConvertPixelsToYTwips(formGraphics, picParseFixedLine.Height))
                        .Width = lstLocalFields.Width
                    End With
                End With
                'Place the names box - control array
                With picParseFixedLineContainer
                    .Top = lstLocalFields.Top
                    .Left = lstLocalFields.Left
                    .Width = lstLocalFields.Width
                    .Height = ConvertTwipsToYPixels(formGraphics,
                                                    CInt(ConvertPixelsToYTwips(formGraphics, hscParseFixedLine.Top) +
                                                    ConvertPixelsToYTwips(formGraphics, hscParseFixedLine.Height) * 1.2))
                    lstLocalFields.Top = ConvertTwipsToYPixels(formGraphics,
                                                               CInt(ConvertPixelsToYTwips(formGraphics, picParseFixedLineContainer.Top) +
                                                               ConvertPixelsToYTwips(formGraphics, picParseFixedLineContainer.Height) * 1.2))
                    lstLocalFields.Height = ConvertTwipsToYPixels(formGraphics,
                                                       CInt(ConvertPixelsToYTwips(formGraphics, lstLocalFields.Height) -
                                                       ConvertPixelsToYTwips(formGraphics, picParseFixedLineContainer.Height) * 1.2))
                End With


        End Select

        ' Runs last, once the field count and layout are ready; it also selects the first row.
        DisplayCalnevioFieldList()

        Exit Sub

ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "Form_Load", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Fills the CALNEVIO list with the displayed normal fields in array order. Then, for each
    ''' antibiotic, it adds a name row (variable sequence only) followed by a result row.
    ''' GetAntibioticNumber, InsertAntibiotic and DeleteAntibiotic depend on this order.
    ''' </summary>
    Private Sub DisplayCalnevioFieldList()
        On Error GoTo ProcError

        Dim OriginalDateFormat As String
        Dim ExportFieldName As String
        Dim ImportFieldName As String
        Dim ThisAbxNumber As Integer
        Dim lvListItem As ListViewItem

        lvCalnevioFields.Items.Clear()

        'Export fields in normal order
        For i As Integer = 1 To UBound(BacLinkFields)
            With BacLinkFields(i)
                ' Hidden fields get no row, which is why each row's Tag holds its BacLinkFields
                ' index.
                If .ImportField.IncludeInDisplay Then

                    ' Date rows show their current format in parentheses after the description.
                    If .ExportField.dbType = "DATE" Then
                        OriginalDateFormat = " (" & .ImportField.DateField.DateFormat & ")"
                    Else
                        OriginalDateFormat = ""
                    End If

                    ' Patch 20: Remove parentheses
                    If .ImportField.LocalFixedValue <> "" Then
                        ImportFieldName = "'" & .ImportField.LocalFixedValue & "'"
                    ElseIf .ImportField.LocalFieldName <> "" Then
                        ImportFieldName = .ImportField.LocalFieldName
                    Else
                        ImportFieldName = "<" & TorroTec_Resources.None & ">"
                    End If

                    lvListItem = New ListViewItem
                    lvListItem.Text = DynamicTranslator.DataField(.ImportField.CalnevioDescription) & OriginalDateFormat & " = " & ImportFieldName
                    lvListItem.Tag = CStr(i)

                    lvCalnevioFields.Items.Add(lvListItem)
                    lvListItem = Nothing

                End If
            End With
        Next

        'Antibiotic fields
        For ThisAbxNumber = 1 To UBound(ImportFileDrugs)

            With ImportFileDrugs(ThisAbxNumber)
                If BaclinkConfig.ImportFile.VariableSequence Then
                    ' Name rows exist only in variable-sequence files, and each one is added just
                    ' before its result row.
                    If .DrugNameField <> "" Then
                        ExportFieldName = .DrugNameField
                    Else
                        ExportFieldName = "<" & TorroTec_Resources.None & ">"
                    End If
                    lvCalnevioFields.Items.Add(New ListViewItem(MakeAntibioticDisplayName(ThisAbxNumber, "ABXNAME") & " = " & ExportFieldName))
                End If

                If .DrugResultField <> "" Then
                    ExportFieldName = .DrugResultField
                Else
                    ExportFieldName = "<" & TorroTec_Resources.None & ">"
                End If

                lvListItem = New ListViewItem
                lvListItem.Text = MakeAntibioticDisplayName(ThisAbxNumber, "ABXRESULT") & " = " & ExportFieldName
                lvListItem.Tag = CStr(ThisAbxNumber)
                lvCalnevioFields.Items.Add(lvListItem)
                lvListItem = Nothing
            End With
        Next

        ' Selecting the first row raises SelectedIndexChanged, which sets the date combo and the
        ' buttons for it.
        If lvCalnevioFields.Items.Count > 0 Then
            lvCalnevioFields.Items(0).Selected = True
            Me.ActiveControl = lvCalnevioFields
        End If
        Exit Sub

ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "DisplayCalnevioFieldList", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub
    ''' <summary>
    ''' Slides the sample-line picture inside its container in step with the scrollbar. The new left
    ''' edge is scrollbar left + (scrollbar width - picture width) × value / (Maximum - LargeChange
    ''' + 1). With the denominator 100 set by ReadNextRecord, value 0 puts the line flush left and
    ''' value 100 brings its right end to the scrollbar's right end. For example, a picture 2000
    ''' twips wide over a 1000-twip bar at value 50 moves 500 twips left.
    ''' </summary>
    Private Sub hscParseFixedLine_Change(ByVal newScrollValue As Integer)

        'Move picture position within the container to show a different part of the string

        Dim formGraphics As Graphics = CreateGraphics()
        With picParseFixedLine
            .Left = ConvertTwipsToXPixels(formGraphics,
                                          CInt(ConvertPixelsToXTwips(formGraphics, hscParseFixedLine.Left) +
                                          (-ConvertPixelsToXTwips(formGraphics, picParseFixedLine.Width) +
                                           ConvertPixelsToXTwips(formGraphics, hscParseFixedLine.Width)) * newScrollValue /
                                         (hscParseFixedLine.Maximum - hscParseFixedLine.LargeChange + 1)))
        End With
        formGraphics.Dispose()

    End Sub

    ''' <summary>
    ''' Picking a column clears the fixed value, so MatchDataFields uses the column.
    ''' </summary>
    Private Sub lstLocalFields_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstLocalFields.SelectedIndexChanged
        txtFixedValue.Text = ""
    End Sub

    Private Sub lstLocalFields_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstLocalFields.DoubleClick
        MatchDataFields()
    End Sub

    ''' <summary>
    ''' Enables the date combo only when the given BacLinkFields entry (slot 0 when no normal field
    ''' is selected) has a DATE export type, and shows that field's saved format. TODAY selects the
    ''' combo's last item.
    ''' </summary>
    Private Sub AdjustDateCombo(ByRef TheFieldNumber As Integer)
        Dim DateFormatForField As String
        With cmbDateFormats
            .Enabled = BacLinkFields(TheFieldNumber).ExportField.dbType = "DATE"
            If .Enabled Then
                .BackColor = System.Drawing.SystemColors.Window
                DateFormatForField = BacLinkFields(TheFieldNumber).ImportField.DateField.DateFormat
                If UCase(DateFormatForField) = "TODAY" Then
                    .SelectedIndex = .Items.Count - 1
                Else
                    .Text = DateFormatForField
                End If
            Else
                .Text = ""
            End If
        End With
    End Sub

    Private Sub lvCalnevioFields_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lvCalnevioFields.DoubleClick
        ' Item indices from m_FirstAntibioticField - 1 onward are antibiotic rows; double-clicking
        ' one runs Define only when the button is enabled.
        If lvCalnevioFields.Items.IndexOf(lvCalnevioFields.SelectedItems(0)) >= m_FirstAntibioticField - 1 Then
            If DefineFieldButton.Enabled Then DefineAntibiotic()
        End If
    End Sub

    ''' <summary>
    ''' Toggles a boundary at the clicked character position of the fixed-width sample line, then
    ''' rebuilds the columns and reparses the current line.
    ''' </summary>
    Private Sub picParseFixedLine_MouseDown(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs) Handles picParseFixedLine.MouseDown
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000

        Dim OLDBACKCOLOR As Integer
        Dim param As Object
        Dim formGraphics As Graphics = CreateGraphics()
        Dim X As Single = ConvertPixelsToXTwips(formGraphics, eventArgs.X)
        Dim Y As Single = ConvertPixelsToYTwips(formGraphics, eventArgs.Y)
        ' The width of one character in the monospaced font, in twips.
        Dim lngBlockWidth As Integer = CInt(ConvertPixelsToXTwips(formGraphics, TextRenderer.MeasureText("X", picParseFixedLine.Font, System.Drawing.Size.Empty, TextFormatFlags.NoPadding).Width))
        formGraphics.Dispose()

        Dim iPosition As Integer
        Dim ParseFixedLineCopy() As String = New String() {}

        With picParseFixedLine
            ' Adding half a character width before integer division rounds to the nearest
            ' boundary. With a 150-twip width, a click at 680 gives (680 + 75) \ 150 = 5, so a
            ' column starts at character 6. X is measured inside the picture, which moves with
            ' scrolling, so it counts from the start of the line.
            iPosition = (X + (lngBlockWidth \ 2)) \ lngBlockWidth
            ' Clicks beyond the flag array are ignored.
            If iPosition <= UBound(FixedPositionTaken) Then
                If FixedPositionTaken(iPosition) = False Then
                    OLDBACKCOLOR = ColorTranslator.ToOle(.ForeColor)
                Else
                    OLDBACKCOLOR = ColorTranslator.ToOle(.BackColor)
                End If
                FixedPositionTaken(iPosition) = Not FixedPositionTaken(iPosition)
            End If
        End With
        GetFixedFieldsFromPositions()
        ParseFixedRecordAllFields(m_ParseFixedLine, ConfigSampleFileFields, ParseFixedLineCopy)
        DisplayLocalFieldList(ParseFixedLineCopy)
    End Sub

    ''' <summary>
    ''' Entering the box clears the list selection; if a column was selected, the list's handler
    ''' also empties this box.
    ''' </summary>
    Private Sub txtFixedValue_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtFixedValue.Enter
        lstLocalFields.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Enter confirms the match; every other key passes through unchanged.
    ''' </summary>
    Private Sub txtFixedValue_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles txtFixedValue.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then MatchDataFields()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub hscParseFixedLine_Scroll(ByVal eventSender As Object, ByVal eventArgs As ScrollEventArgs) Handles hscParseFixedLine.Scroll
        Dim Type As System.Windows.Forms.ScrollEventType = eventArgs.Type
        ' The picture is moved only when scrolling ends, not while the thumb is dragged.
        If Type = System.Windows.Forms.ScrollEventType.EndScroll Then
            hscParseFixedLine_Change(eventArgs.NewValue)
        End If
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Remembers which normal field or antibiotic the new selection points to, and updates the date
    ''' combo and buttons. Both numbers are reset first, so exactly one of them, or neither, is
    ''' nonzero.
    ''' </summary>
    Private Sub lvCalnevioFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvCalnevioFields.SelectedIndexChanged

        Dim selectedItem As ListViewItem
        Dim ThisAbxNumber As Integer
        Dim ListIndexNum As Integer
        Dim ThisAbxResultField As Boolean = False

        m_BacLinkFieldNumber = 0
        m_AntibioticNumber = 0
        ' When the selection is cleared, this gives the default button state.
        If lvCalnevioFields.SelectedItems.Count = 0 Then
            AdjustAntibioticButtons(0, False)
            Exit Sub
        End If

        selectedItem = lvCalnevioFields.SelectedItems(0)

        'The selected item in the list box points to a field
        ListIndexNum = lvCalnevioFields.Items.IndexOf(selectedItem) + 1

        Select Case ListIndexNum
            'If a BacLink field is selected...
            Case 1 To m_NumNormalCalnevioFieldsDisplay
                'Find the BacLink field index number
                m_BacLinkFieldNumber = CInt(Val(selectedItem.Tag))
            Case Else
                m_AntibioticNumber = GetAntibioticNumber(ListIndexNum, ThisAbxResultField)
        End Select

        AdjustDateCombo(m_BacLinkFieldNumber)
        AdjustAntibioticButtons(m_AntibioticNumber, ThisAbxResultField)
    End Sub

    Private Sub txtFixedValue_TextChanged(sender As Object, e As EventArgs) Handles txtFixedValue.TextChanged
    End Sub

    ''' <summary>
    ''' Set while an Add is running so a second click arriving before it finishes is ignored.
    ''' </summary>
    Dim _cmdModifyAntibioticList_was_0_in_progress As Boolean
    Private Sub _cmdModifyAntibioticList_0_Click(sender As Object, e As EventArgs) Handles _cmdModifyAntibioticList_0.Click

        ' Add Abx button
        ' Code below protects from second click before first one completes.
        ' I don't know why this happens with this button but not others.
        ' Maybe due to the time it takes to update various lists.

        If _cmdModifyAntibioticList_was_0_in_progress Then
            Exit Sub
        Else
            _cmdModifyAntibioticList_was_0_in_progress = True
        End If
        ' On error the handler reports it and resumes at L19999, so the guard flag is always
        ' cleared.
        On Error GoTo ProcError
        AddAntibiotic()
L19999:
        _cmdModifyAntibioticList_was_0_in_progress = False
        Exit Sub

ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "cmdModifyAntibioticList", MODULE_NAME, False, False)
        Resume L19999
        Resume

    End Sub

    ''' <summary>
    ''' Same re-entry guard, for Delete.
    ''' </summary>
    Dim _cmdModifyAntibioticList_was_1_in_progress As Boolean
    Private Sub _cmdModifyAntibioticList_1_Click(sender As Object, e As EventArgs) Handles _cmdModifyAntibioticList_1.Click

        ' Delete Abx button
        ' Code below protects from second click before first one completes.
        ' I don't know why this happens with this button but not others.
        ' Maybe due to the time it takes to update various lists.


        If _cmdModifyAntibioticList_was_1_in_progress Then
            Exit Sub
        Else
            _cmdModifyAntibioticList_was_1_in_progress = True
        End If

        On Error GoTo ProcError
        DeleteAntibiotic()
L19999:
        _cmdModifyAntibioticList_was_1_in_progress = False
        Exit Sub

ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "cmdModifyAntibioticList", MODULE_NAME, False, False)
        Resume L19999
        Resume

    End Sub

    ''' <summary>
    ''' Runs Define and reports any error.
    ''' </summary>
    Private Sub _cmdModifyAntibioticList_2_Click(sender As Object, e As EventArgs) Handles DefineFieldButton.Click

        ' Define Abx button
        ' No need to protect against 2x click.

        On Error GoTo ProcError
        DefineAntibiotic()
        Exit Sub

ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "cmdModifyAntibioticList", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Same re-entry guard, for Insert.
    ''' </summary>
    Dim _cmdModifyAntibioticList_was_3_in_progress As Boolean
    Private Sub _cmdModifyAntibioticList_3_Click(sender As Object, e As EventArgs) Handles _cmdModifyAntibioticList_3.Click

        ' Insert Abx button
        ' Code below protects from second click before first one completes.
        ' I don't know why this happens with this button but not others.
        ' Maybe due to the time it takes to update various lists.


        If _cmdModifyAntibioticList_was_3_in_progress Then
            Exit Sub
        Else
            _cmdModifyAntibioticList_was_3_in_progress = True
        End If
        On Error GoTo ProcError
        InsertAntibiotic()
L19999:
        _cmdModifyAntibioticList_was_3_in_progress = False
        Exit Sub

ProcError:
        SystemErrorHandler(Err.Number, Err.Description, "cmdModifyAntibioticList", MODULE_NAME, False, False)
        Resume L19999
        Resume

    End Sub

    ''' <summary>
    ''' On success, swaps the instructions panel for the loaded-file panel and captions the frame
    ''' with the file name. Next stays enabled only while a text reader has more data; for formats
    ''' without a reader the button keeps its state. On failure, the instructions come back.
    ''' </summary>
    Private Sub _cmdSampleFile_0_Click(sender As Object, e As EventArgs) Handles _cmdSampleFile_0.Click
        ' Select Sample File button
        Dim SampleFileName As String = String.Empty
        Dim SampleFilePath As String = String.Empty
        Dim SampleTableName As String = String.Empty
        If LoadSampleFile(SampleFilePath, SampleFileName, SampleTableName) Then
            If Not SampleTextFileReader Is Nothing Then
                _cmdSampleFile_1.Enabled = Not SampleTextFileReader.EndOfData
            End If
            InstructionsSplitContainer.Panel1Collapsed = True
            InstructionsSplitContainer.Panel2Collapsed = False
            fraLocalFields.Text = SampleFileName

        Else
            InstructionsSplitContainer.Panel1Collapsed = False
            InstructionsSplitContainer.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' For text formats Next is switched off at end of data. For cached rows, ReadNextRecord
    ''' returns False after the last row and the list keeps showing it.
    ''' </summary>
    Private Sub _cmdSampleFile_1_Click(sender As Object, e As EventArgs) Handles _cmdSampleFile_1.Click
        ' Next record button
        ReadNextRecord()
        If Not SampleTextFileReader Is Nothing Then
            _cmdSampleFile_1.Enabled = Not SampleTextFileReader.EndOfData
        End If
    End Sub

    ''' <summary>
    ''' Closes the sample and brings the instructions panel back.
    ''' </summary>
    Private Sub _cmdSampleFile_2_Click(sender As Object, e As EventArgs) Handles _cmdSampleFile_2.Click
        ' New file button
        CloseSampleFile()
        InstructionsSplitContainer.Panel1Collapsed = False
        InstructionsSplitContainer.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' The list dialog can change which fields are displayed, so the count and the rows are
    ''' rebuilt. This moves where the antibiotic rows start.
    ''' </summary>
    Private Sub ModifyTheListOfDataFieldsButton_Click(sender As Object, e As EventArgs) Handles ModifyTheListOfDataFieldsButton.Click
        ' Click Modify the list of data fields button
        Using dlgChooseDataFields As New frmConfigFieldsList
            FormHelper.ShowModalChild(Me, dlgChooseDataFields, False, FormStartPosition.CenterParent)
        End Using

        CountDisplayFields()
        DisplayCalnevioFieldList()
        Return
    End Sub


End Class
End Namespace
