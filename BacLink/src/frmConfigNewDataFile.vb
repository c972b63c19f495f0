' Lets the user choose the format, file name, table name and folder for a new export data file,
' working on m_TempConfigExportFile taken from BaclinkConfig.ExportFile. Load fills the controls
' from that structure and supplies a wildcard name and a folder when they are blank. Changing the
' format, or leaving the file-name box, rewrites the name's extension to match the format and
' enables the table-name box only for Access and NARMS. OK writes the controls back and assigns
' the structure to BaclinkConfig.ExportFile, while Cancel only closes.
Option Strict On
Option Explicit On

Imports TorroTec
Imports TorroTec.TorroTec_Resources
Imports System.IO

Namespace BacLink
Friend Class frmConfigNewDataFile
	Inherits FormTemplate

	''' <summary>
	''' Passed to SystemErrorHandler so errors raised in Load are reported against this form.
	''' </summary>
	Const MODULE_NAME As String = "frmConfigNewDataFile"

    ' This form requires a Type_ExportFileStructure to have been
    ' placed in variable ExportFile within the current business object.

    Dim m_TempConfigExportFile As Type_ExportFileStructure


	''' <summary>
	''' The location, table-name and file-name boxes are blanked here; Load fills them with the
	''' stored values.
	''' </summary>
	Protected Overrides Sub ApplyTranslations()
		_cmdAction_0.Text = OK1
		_cmdAction_1.Text = Cancel1
		cmdOptions.Text = Options1
		cmdBrowse.Text = Browse1
		_txtDataFileInformation_2.Text = String.Empty
		OutputFileTableNameTextBox.Text = String.Empty
		OutputFileNameTemplateTextBox.Text = String.Empty
		_lblFilenamePrompt_2.Text = DataConfidentiality
		_lblFilenamePrompt_1.Text = FileLocation
		_lblFilenamePrompt_0.Text = FileName
		Label2.Text = FileFormat
		_Label4_1.Text = TableName
		Me.Text = NewDataFile
	End Sub

	Private Sub frmConfigNewDataFile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Set on entry and cleared at Form_Load_Exit on both the normal and error paths, so it
		' only stops a nested Load while one is running.
		Static FormLoadComplete As Boolean

		If FormLoadComplete Then Exit Sub
		FormLoadComplete = True

		On Error GoTo Form_Load_Error

		'Make instance of ExportFile object so data may be passed to and from here.
		'For this module, only the filename, table name, and format are used
		Dim iCount As Integer
        m_TempConfigExportFile = BaclinkConfig.ExportFile

		Call FillOutputFormats(cmbOutputFileFormat)

        For iCount = 1 To UBound(OutputFormats)
            If m_TempConfigExportFile.FileFormat = OutputFormats(iCount).TextInternal Then
				' OutputFormats starts at 1 and the combo at 0, so a match at iCount = 3 selects
				' item 2. Setting SelectedIndex fires the format-change handler, which can clear
				' the table-name box; the step below refills it.
				cmbOutputFileFormat.SelectedIndex = iCount - 1
				Exit For
			End If
		Next iCount


        With m_TempConfigExportFile
            ' A blank name becomes a wildcard: '*.sqlite' for SQLite, otherwise '*.' plus the
            ' trimmed laboratory code (code ' ABC ' gives '*.ABC'), or '*.*' with no code.
            If .DataFileName = "" Then
                If .FileFormat = BacLinkOutputFileFormats.SQLite Then
                    .DataFileName = "*.sqlite"
                Else
                    If BaclinkConfig.LaboratoryCode <> "" Then
                        .DataFileName = "*." & Trim(BaclinkConfig.LaboratoryCode)
                    Else
                        .DataFileName = "*.*"
                    End If
                End If
            End If

            OutputFileNameTemplateTextBox.Text = .DataFileName

            With OutputFileTableNameTextBox
            ' Same enable rule as the format-change handler, but the box is filled from the stored
            ' DataTableName instead of being cleared.
            Select Case OutputFormats(cmbOutputFileFormat.SelectedIndex + 1).TextInternal
                Case BacLinkOutputFileFormats.Access, BacLinkOutputFileFormats.NARMS
                    .BackColor = System.Drawing.SystemColors.Window
                    .Enabled = True
                    .Text = m_TempConfigExportFile.DataTableName
                Case Else
                    .Enabled = False
                    .Text = ForAccessFilesOnly
            End Select
            End With

            ' A blank folder falls back to the import file's folder, then to the application data
            ' path.
            If .DataFileLocation = "" Then
                If BaclinkConfig.ImportFile.DataFileLocation <> "" Then
                    .DataFileLocation = BaclinkConfig.ImportFile.DataFileLocation
                Else
                    .DataFileLocation = UsePath(ApplicationDataPath)
                End If
            End If
            _txtDataFileInformation_2.Text = .DataFileLocation
		End With

		'  Populate Data Confidentiality Dropdown
		cboDataConfidentiality.Items.Add(PatientHealthInformationData)
		' The order of these adds fixes each choice's index; the index 0 default below relies on
		' PatientHealthInformationData being first.
		cboDataConfidentiality.Items.Add(DeIdentifiedData)
		cboDataConfidentiality.Items.Add(LimitedDataSet)
		cboDataConfidentiality.Items.Add(UserDefinedCriteria)

		cboDataConfidentiality.SelectedIndex = 0 'Default is Personal Health Information

Form_Load_Exit:
		FormLoadComplete = False
		Exit Sub

Form_Load_Error:
		' After reporting, Resume jumps to Form_Load_Exit, so the reentry flag is still cleared.
		SystemErrorHandler(Err.Number, Err.Description, "Form_Load", MODULE_NAME, False, False)
		Resume Form_Load_Exit
	End Sub

    ''' <summary>
    ''' This runs both when the format changes and when the file-name box loses focus. Both
    ''' events reset the extension, while only a format change clears the table-name box.
    ''' </summary>
    Private Sub cmbOutputFileFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbOutputFileFormat.SelectedIndexChanged, OutputFileNameTemplateTextBox.Leave

        Dim templateFileName As String

        With OutputFileTableNameTextBox
            Select Case OutputFormats(cmbOutputFileFormat.SelectedIndex + 1).TextInternal
                Case BacLinkOutputFileFormats.Access, BacLinkOutputFileFormats.NARMS
                    .BackColor = System.Drawing.SystemColors.Window
                    .Enabled = True
                    If eventSender Is cmbOutputFileFormat Then .Text = ""
                Case Else
                    .Enabled = False
                    .Text = ForAccessFilesOnly
            End Select
        End With

        templateFileName = OutputFileNameTemplateTextBox.Text
        If Not String.IsNullOrWhiteSpace(templateFileName) Then
            'make sure the file name corresponds to the selected output file format by replacing the extension
            Dim sFilename As String
            Dim sFileExtension As String
            Dim newExtension As String

            ' sFilename is the name with its extension and sFileExtension starts as the name
            ' without it, so '*.ABC' gives '*.ABC' and '*'.
            sFilename = IO.Path.GetFileName(templateFileName)
            sFileExtension = IO.Path.GetFileNameWithoutExtension(templateFileName)

            ' The matching extension constant is appended to the bare name; formats not listed
            ' here append nothing, so '*.ABC' would become '*'.
            Select Case OutputFormats(cmbOutputFileFormat.SelectedIndex + 1).TextInternal
                Case BacLinkOutputFileFormats.CALNEVIO_5, BacLinkOutputFileFormats.dBASE
                    newExtension = FileExtensions.dBASE
                    sFileExtension += newExtension
                Case BacLinkOutputFileFormats.Access, BacLinkOutputFileFormats.NARMS
                    newExtension = FileExtensions.Access
                    sFileExtension += newExtension
                Case BacLinkOutputFileFormats.SQLite
                    newExtension = FileExtensions.SQLite
                    sFileExtension += newExtension
            End Select
            ' Replace swaps only the name text within the full string, so any folder part typed
            ' before the name is kept.
            OutputFileNameTemplateTextBox.Text = templateFileName.Replace(sFilename, sFileExtension)
        End If

    End Sub

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' The folder dialog opens at the import file's folder, not the current export folder.
            Using SelectFolderDlg As New SelectFolderDialog(BaclinkConfig.ImportFile.DataFileLocation, ChooseAFolder, True)
                ' Only an OK result changes the folder; otherwise the structure and text box keep
                ' their values.
                If FormHelper.ShowModalChild(Me, SelectFolderDlg, False, System.Windows.Forms.FormStartPosition.CenterParent) = System.Windows.Forms.DialogResult.OK Then
                    m_TempConfigExportFile.DataFileLocation = SelectFolderDlg.SelectedPath
                    _txtDataFileInformation_2.Text = m_TempConfigExportFile.DataFileLocation
                End If
            End Using

        Finally
            Cursor = System.Windows.Forms.Cursors.Arrow
        End Try
    End Sub

	Private Sub _cmdAction_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cmdAction_0.Click
		' OK button click

		With m_TempConfigExportFile
			' SelectedIndex + 1 turns the 0-based combo position back into the 1-based
			' OutputFormats index.
			.FileFormat = OutputFormats(cmbOutputFileFormat.SelectedIndex + 1).TextInternal
			.DataFileName = OutputFileNameTemplateTextBox.Text
            ' Non-Access, non-NARMS formats store an empty table name, so the placeholder text in
            ' the disabled box is never saved.
            Select Case .FileFormat
                Case BacLinkOutputFileFormats.Access, BacLinkOutputFileFormats.NARMS
                    .DataTableName = OutputFileTableNameTextBox.Text
                Case Else
                    .DataTableName = ""
            End Select

            ' The folder is read from the text box, so whatever it shows, typed or picked with
            ' Browse, is what gets saved.
            .DataFileLocation = _txtDataFileInformation_2.Text
            BaclinkConfig.ExportFile = m_TempConfigExportFile
		End With

		Close()

	End Sub

	''' <summary>
	''' Closes without assigning to BaclinkConfig.ExportFile.
	''' </summary>
	Private Sub _cmdAction_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cmdAction_1.Click
		' Cancel button click
		Close()
	End Sub

End Class
End Namespace
