' Lets the user choose and order the lab data fields shown in three report sections (two clinical
' lists and a results list), and pick the antibiotic results format and the data fields font. Load
' copies g_ClinicalReportFormatTemporary into the form. List 0 holds every non-antibiotic field in
' field-number order, and lists 1 to 3 hold the chosen fields with each field number stored as
' item data. The arrow and move buttons edit lists 1 to 3, and the selection handler keeps one of
' those lists selected at a time so the move buttons know which list to act on. Only the OK button
' writes the lists, format and font back to g_ClinicalReportFormatTemporary; Cancel just closes
' the form.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace CALNEVIO
Friend Class frmDataEntryReportData
	Inherits System.Windows.Forms.Form
	
	Const MODULE_NAME As String = "frmDataEntryReportData"
	
	''' <summary>
	''' Working copy of the data fields font, filled from g_ClinicalReportFormatTemporary on load
	''' and written back to it only when OK is pressed.
	''' </summary>
	Dim m_DataFieldsFont As FontInfo
	
	
	Private Sub SetControlFont(ByRef TheControl As System.Windows.Forms.Control, ByRef TheFont As FontInfo)
		
		Dim rslt As Boolean
		Dim NewFont As FontInfo
		Dim FontOnSystem As FontInfo
		
		' Errors are ignored, so a failed font lookup falls through to the next candidate instead
		' of stopping the form.
		On Error Resume Next
		
		' Candidate fonts are tried in order: the requested font, then g_PrinterReportFont, then
		' Times 10 in g_LanguageCharacterSet. The method stops at the first one that
		' LookForPrinterOrScreenFont reports as found on screen.
		If LookForPrinterOrScreenFont(DataFileFormats.Screen, TheFont, FontOnSystem, False) Then
			Exit Sub
		End If
		
		If LookForPrinterOrScreenFont(DataFileFormats.Screen, g_PrinterReportFont, FontOnSystem, False) Then
			Exit Sub
		End If
		
		Call DefineFont(NewFont, "TIMES", 10, g_LanguageCharacterSet, False, False, False)
		rslt = LookForPrinterOrScreenFont(DataFileFormats.Screen, NewFont, FontOnSystem, False)
		
	End Sub

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
        Dim i As Integer

        On Error GoTo cmdActionClick_Error
        Select Case Index

            Case 0

                ' OK button. Any error goes to errMsg and the form stays open.
                With g_ClinicalReportFormatTemporary
                    ' Row 0 of the combo box means measurements and interpretations, and row 1
                    ' means interpretations only.
                    .MeasurementsAndInterpretations = (cmbAntibioticResultsFormat.SelectedIndex = 0)
                    .DataFieldsFont = m_DataFieldsFont

                    ' ReDim to Count gives bounds 0..Count, and only elements 1..Count are filled,
                    ' so element 0 is unused. The load loops read from 1 in the same way. An empty
                    ' list leaves an array holding only element 0.
                    ReDim .DataFieldsClinical1(lstFieldList.Item(1).Items.Count)
                    ReDim .DataFieldsClinical2(lstFieldList.Item(2).Items.Count)
                    ReDim .DataFieldsResults(lstFieldList.Item(3).Items.Count)

                    For i = 1 To UBound(.DataFieldsClinical1)
                        ' Array slot i takes the field number stored on list row i - 1. For
                        ' example, three rows fill slots 1, 2 and 3 from rows 0, 1 and 2.
                        .DataFieldsClinical1(i) = VB6.GetItemData(lstFieldList.Item(1), i - 1)
                    Next i
                    For i = 1 To UBound(.DataFieldsClinical2)
                        .DataFieldsClinical2(i) = VB6.GetItemData(lstFieldList.Item(2), i - 1)
                    Next i
                    For i = 1 To UBound(.DataFieldsResults)
                        .DataFieldsResults(i) = VB6.GetItemData(lstFieldList.Item(3), i - 1)
                    Next i


                End With

                Me.Close()
                Exit Select
            Case 1
                Me.Close()
                Exit Select
        End Select
        Exit Sub

cmdActionClick_Error:
        Call errMsg(Err, "cmdActionClick", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub
    Private Sub cmdArrow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdArrow.Click
        Dim Index As Integer = cmdArrow.GetIndex(eventSender)
        Dim iBox As Integer
        Dim bAdd As Boolean
        Dim iFieldNum As Integer

        ' The buttons come in pairs per target list: even indexes add and odd indexes remove. For
        ' example, index 0 adds to list 1, index 3 removes from list 2, and index 5 removes from
        ' list 3.
        iBox = Index \ 2 + 1
        bAdd = Index Mod 2 = 0

        ' Load fills list 0 with fields 1..g_NumLabDataFields_WithoutAbx in order, so row r is
        ' field r + 1. With nothing selected this gives 0, but adding is skipped in that case.
        iFieldNum = lstFieldList.Item(0).SelectedIndex + 1

        If bAdd Then
            'Add to data field entry position list
            If lstFieldList.Item(0).SelectedIndex >= 0 Then
                ' Nothing checks for duplicates, so the same field can be added to a list more
                ' than once.
                lstFieldList.Item(iBox).Items.Add(ivFieldDictTranslate(g_LabDataFields(iFieldNum).Description))
                VB6.SetItemData(lstFieldList.Item(iBox), lstFieldList.Item(iBox).Items.Count - 1, iFieldNum)
            End If
        Else
            'Remove from data field entry position list
            If lstFieldList.Item(iBox).SelectedIndex >= 0 Then
                lstFieldList.Item(iBox).Items.RemoveAt(lstFieldList.Item(iBox).SelectedIndex)
            End If
        End If


    End Sub
    Private Sub cmdMoveUpDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUpDown.Click
        Dim Index As Integer = cmdMoveUpDown.GetIndex(eventSender)
        Dim i As Integer
        Dim iSelectedBox As Integer
        Dim sString As String
        Dim sData As String

        ' Takes the first target list that has a selection. The selection handler leaves only one
        ' target list selected at a time.
        For i = 1 To 3
            If lstFieldList.Item(i).SelectedIndex >= 0 Then
                iSelectedBox = i
                Exit For
            End If
        Next i

        If iSelectedBox > 0 Then
            With lstFieldList.Item(iSelectedBox)
                ' Saves the selected row's text and field number before they are overwritten by
                ' the neighbouring row.
                sString = VB6.GetItemString(lstFieldList.Item(iSelectedBox), .SelectedIndex)
                sData = VB6.GetItemData(lstFieldList.Item(iSelectedBox), .SelectedIndex)
                Select Case Index
                    Case 0
                        If (.SelectedIndex > 0) Then
                            'Move up
                            VB6.SetItemString(lstFieldList.Item(iSelectedBox), .SelectedIndex, VB6.GetItemString(lstFieldList.Item(iSelectedBox), .SelectedIndex - 1))
                            VB6.SetItemData(lstFieldList.Item(iSelectedBox), .SelectedIndex, VB6.GetItemData(lstFieldList.Item(iSelectedBox), .SelectedIndex - 1))
                            VB6.SetItemString(lstFieldList.Item(iSelectedBox), .SelectedIndex - 1, sString)
                            VB6.SetItemData(lstFieldList.Item(iSelectedBox), .SelectedIndex - 1, CInt(sData))
                            .SelectedIndex = .SelectedIndex - 1
                        End If
                    Case 1
                        If (.SelectedIndex < .Items.Count - 1) Then
                            'Move down
                            VB6.SetItemString(lstFieldList.Item(iSelectedBox), .SelectedIndex, VB6.GetItemString(lstFieldList.Item(iSelectedBox), .SelectedIndex + 1))
                            VB6.SetItemData(lstFieldList.Item(iSelectedBox), .SelectedIndex, VB6.GetItemData(lstFieldList.Item(iSelectedBox), .SelectedIndex + 1))
                            VB6.SetItemString(lstFieldList.Item(iSelectedBox), .SelectedIndex + 1, sString)
                            VB6.SetItemData(lstFieldList.Item(iSelectedBox), .SelectedIndex + 1, CInt(sData))
                            .SelectedIndex = .SelectedIndex + 1
                        End If
                End Select
            End With
        End If


    End Sub
    Private Sub cmdSelectFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectFont.Click
        Dim Index As Integer = cmdSelectFont.GetIndex(eventSender)
		
		Dim i, Ctr As Integer
		Dim rslt As Boolean
		Dim TheFont As FontInfo
		Dim aControl As System.Windows.Forms.Control
		
		On Error Resume Next
		
		' Any error here is ignored because of On Error Resume Next.
		Ctr = UBound(g_ClinicalReportFormatTemporary.ReportHeading)
		
		' Reapplies the working font to all four lists and repaints the form.
		TheFont = m_DataFieldsFont
		If Not rslt Then
			m_DataFieldsFont = TheFont
			For i = 0 To 3
				SetControlFont(lstFieldList(i), TheFont)
				
			Next i
			
			Me.Refresh()
		End If
		
		Exit Sub
		
		Call errMsg(Err, "cmdSelectFont", MODULE_NAME, False, False)
        
    End Sub

    Private Sub frmDataEntryReportData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        On Error GoTo Form_Load_Error

        With lstFieldList.Item(0)
            ' Row i - 1 corresponds to field number i, which cmdArrow_Click relies on when
            ' converting a selection back to a field number.
            For i = 1 To g_NumLabDataFields_WithoutAbx
                .Items.Add(ivFieldDictTranslate(g_LabDataFields(i).Description))
            Next i
        End With

        With cmbAntibioticResultsFormat
            .Items.Add(ivDictTranslate("Measurements and interpretations"))
            .Items.Add(ivDictTranslate("Interpretations"))
            ' CInt(True) is -1 in Visual Basic. So True gives 1 - 1 = 0 (measurements and
            ' interpretations), and False gives 1 - 0 = 1 (interpretations).
            .SelectedIndex = 1 - Math.Abs(CInt(g_ClinicalReportFormatTemporary.MeasurementsAndInterpretations))
        End With

        With g_ClinicalReportFormatTemporary

            ' Saved arrays are read from index 1, matching how the OK button fills them. Each
            ' stored value is used both to look up the description in g_LabDataFields and as the
            ' row's item data.
            For i = 1 To UBound(.DataFieldsClinical1)
                lstFieldList.Item(1).Items.Add(ivFieldDictTranslate(g_LabDataFields(.DataFieldsClinical1(i)).Description))
                VB6.SetItemData(lstFieldList.Item(1), lstFieldList.Item(1).Items.Count - 1, .DataFieldsClinical1(i))
            Next i
            For i = 1 To UBound(.DataFieldsClinical2)
                lstFieldList.Item(2).Items.Add(ivFieldDictTranslate(g_LabDataFields(.DataFieldsClinical2(i)).Description))
                VB6.SetItemData(lstFieldList.Item(2), lstFieldList.Item(2).Items.Count - 1, .DataFieldsClinical2(i))
            Next i
            For i = 1 To UBound(.DataFieldsResults)
                lstFieldList.Item(3).Items.Add(ivFieldDictTranslate(g_LabDataFields(.DataFieldsResults(i)).Description))
                VB6.SetItemData(lstFieldList.Item(3), lstFieldList.Item(3).Items.Count - 1, .DataFieldsResults(i))
            Next i


            ' The font is copied into the working field so that Cancel leaves the saved format
            ' unchanged.
            m_DataFieldsFont = .DataFieldsFont

            For i = 0 To 3
                SetControlFont(lstFieldList.Item(i), .DataFieldsFont)
            Next i


        End With

        Exit Sub

Form_Load_Error:
        Call errMsg(Err, "Form_Load", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    Private Sub lstFieldList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFieldList.SelectedIndexChanged
        Dim Index As Integer = lstFieldList.GetIndex(eventSender)
        Dim i As Integer

        With lstFieldList.Item(Index)
            ' Clearing the other lists raises their own SelectedIndexChanged events, which clear
            ' this list in turn. So the selection is saved here and restored after the loop.
            Dim iSelectedIndex As Integer = .SelectedIndex

            ' Only lists 1 to 3 are cleared. List 0 keeps its selection, and selecting in list 0
            ' clears every target list.
            For i = 1 To 3
                If i <> Index Then
                    lstFieldList.Item(i).SelectedIndex = -1
                End If
            Next i

            .SelectedIndex = iSelectedIndex

            ' The move buttons work only for target lists. Up needs a row above the selection and
            ' down needs a row below it.
            cmdMoveUpDown(0).Enabled = (.SelectedIndex > 0) And (Index > 0)
            cmdMoveUpDown(1).Enabled = (.SelectedIndex < .Items.Count - 1) And (Index > 0)
        End With

    End Sub
End Class
End Namespace
