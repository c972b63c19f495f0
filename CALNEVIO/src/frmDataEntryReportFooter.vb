' Edits the two report footer lines held in s_clinicalReportFormatTemporary. Load fills the
' alignment combos, copies the footer font and alignment arrays into working arrays, inserts a
' default legend line when both footers are blank, and shows each line's text, alignment and font
' in its text box. The alignment and font handlers change only the working arrays and text boxes.
' OK writes everything back, and Cancel closes without writing. The format arrays use slots 1 and
' 2 while the control arrays start at 0, hence the Index + 1 and I - 1 offsets.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace CALNEVIO
Friend Class frmDataEntryReportFooter
	Inherits System.Windows.Forms.Form
	
    Private Const MODULE_NAME As String = "frmDataEntryReportFooter"
	
	''' <summary>
	''' Working copies indexed like the format arrays: slot 1 for the first footer line, slot 2 for
	''' the second, and slot 0 unused.
	''' </summary>
	Private m_ReportFooterFont() As FontInfo
	Private m_ReportFooterAlignment() As Integer
	
	''' <summary>
	''' Tries the requested font first, then s_printerReportFont, then Times 10 in the language
	''' character set, and gives the control the screen font found. Errors end the routine silently.
	''' </summary>
	Private Sub SetControlFont(ByRef TheControl As System.Windows.Forms.Control, ByRef TheFont As FontInfo)
		
		Dim FoundPrinterFont As Boolean
		Dim PrinterFont As FontInfo
		Dim ScreenFont As FontInfo
		
		On Error GoTo NoFont
		
		If LookForPrinterOrScreenFont(DataFileFormats.Screen, TheFont, ScreenFont, False) = True Then
			FoundPrinterFont = True
		ElseIf LookForPrinterOrScreenFont(DataFileFormats.Screen, s_printerReportFont, ScreenFont, False) = True Then 
			FoundPrinterFont = True
		Else
			DefineFont(PrinterFont, "TIMES", 10, s_languageCharacterSet, False, False, False)
			
			If LookForPrinterOrScreenFont(DataFileFormats.Screen, PrinterFont, ScreenFont, False) = True Then FoundPrinterFont = True
		End If
		
		If FoundPrinterFont Then
			' Each VB6.FontChange call returns a new Font with one property changed, so the five
			' calls are chained to carry every property over from the matched screen font.
			TheControl.Font = VB6.FontChangeName(TheControl.Font, ScreenFont.TheFontName)
			TheControl.Font = VB6.FontChangeSize(TheControl.Font, ScreenFont.TheFontSize)
			TheControl.Font = VB6.FontChangeBold(TheControl.Font, ScreenFont.TheFontBold)
			TheControl.Font = VB6.FontChangeItalic(TheControl.Font, ScreenFont.TheFontItalic)
			TheControl.Font = VB6.FontChangeUnderline(TheControl.Font, ScreenFont.TheFontUnderline)
		End If
		
		Exit Sub
NoFont: 
		
	End Sub
	
	Private Sub cmbAlignment_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmbAlignment.SelectedIndexChanged
		Dim Index As Integer = cmbAlignment.GetIndex(eventSender)
		Dim compboAlignment As System.Windows.Forms.ComboBox = cmbAlignment(Index)
		
		' The item data is 0, 1 or 2 as set in Load, which equals HorizontalAlignment Left, Right
		' or Center, so one value serves both the stored alignment and the text box. Combo 0 maps
		' to footer slot 1.
		m_ReportFooterAlignment(Index + 1) = VB6.GetItemData(cmbAlignment(Index), compboAlignment.SelectedIndex)
		txtReportFooter(Index).TextAlign = VB6.GetItemData(cmbAlignment(Index), compboAlignment.SelectedIndex)
		
	End Sub
	
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
		
		Dim Index As Integer = cmdAction.GetIndex(eventSender)
		
        On Error GoTo ErrHandler

		Dim J As Integer

        Select Case Index
            Case 0
                With s_clinicalReportFormatTemporary
                    ' ReDim without Preserve clears the footer to three empty slots, and the loop
                    ' then refills slots 1 and 2 from text boxes 0 and 1.
                    ReDim .ReportFooter(2)
                    ' The comparison gives True only for Checked.
                    .ReportFooterInclude = chkIncludeReportFooter.CheckState = CheckState.Checked
                    ' Copies of the working arrays are stored, so Cancel leaves
                    ' s_clinicalReportFormatTemporary unchanged.
                    .ReportFooterFont = m_ReportFooterFont.ToArray()
                    .ReportFooterAlignment = m_ReportFooterAlignment.ToArray()

                    For J = 1 To UBound(.ReportFooter)
                        .ReportFooter(J) = txtReportFooter(J - 1).Text
                    Next J
                End With
                Me.Close()
            Case 1
                Me.Close()
        End Select

        Exit Sub

ErrHandler:
        errMsg(Err, "cmdActionClick", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub
	
	Private Sub cmdSelectFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectFont.Click
		Dim Cancel As Boolean
		Dim CommonDialogFont As FontInfo
		Dim Index As Integer = cmdSelectFont.GetIndex(eventSender)
		
		On Error GoTo ErrHandler
		' The dialog opens on this line's current font. The choice is kept in the working array
		' only when the dialog is not cancelled.
		CommonDialogFont = m_ReportFooterFont(Index + 1)
		
		SelectFont(CommonDialogFont, Cancel)
		If Cancel = False Then
			m_ReportFooterFont(Index + 1) = CommonDialogFont
			SetControlFont(txtReportFooter(Index), CommonDialogFont)
			Me.Refresh()
		End If
		
		Exit Sub
		
ErrHandler: 
		errMsg(Err, "cmdSelectFont", MODULE_NAME, False, False)
	End Sub
	
	Private Sub frmDataEntryReportFooter_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim DefaultFooter As Boolean
		Dim I As Integer
		Dim oControl As System.Windows.Forms.Control
		
		On Error GoTo ErrHandler
		
		' Items are added as Left, Right, Center, so a combo's SelectedIndex equals its item data.
		' The Select Case below relies on this.
		For I = 0 To 1
			With cmbAlignment(I)
				.Items.Add(ivDictTranslate("Left"))
				VB6.SetItemData((cmbAlignment(I)), .Items.Count - 1, 0)
				.Items.Add(ivDictTranslate("Right"))
				VB6.SetItemData((cmbAlignment(I)), .Items.Count - 1, 1)
				.Items.Add(ivDictTranslate("Center"))
				VB6.SetItemData((cmbAlignment(I)), .Items.Count - 1, 2)
			End With
		Next I
		
		With s_clinicalReportFormatTemporary
			' ReDim Preserve ensures slots 1 and 2 exist before they are read. Any slots beyond 2
			' are dropped.
			ReDim Preserve .ReportFooter(2)
			ReDim Preserve .ReportFooterFont(2)
			ReDim Preserve .ReportFooterAlignment(2)
			' True converts to -1, and its absolute value of 1 is Checked. False gives 0, which is
			' Unchecked.
			chkIncludeReportFooter.CheckState = System.Math.Abs(CInt(.ReportFooterInclude))
			
			' The working copies are taken before the resets below. Setting each combo's
			' SelectedIndex later raises SelectedIndexChanged, which writes the shown alignment
			' back into m_ReportFooterAlignment.
			m_ReportFooterFont = .ReportFooterFont.ToArray()
			m_ReportFooterAlignment = .ReportFooterAlignment.ToArray()
			
			For I = 1 To UBound(.ReportFooter)
				' DefaultFooter becomes True as soon as any line has non-blank text. Blank lines
				' are reset to Left alignment.
				If Trim(.ReportFooter(I)) <> vbNullString Then
					DefaultFooter = True
				Else
					.ReportFooterAlignment(I) = 0
				End If
			Next I
			
			If DefaultFooter = False Then
				.ReportFooter(1) = "[DATE]  [TIME]       " & ivDictTranslate("R") & " = " & ivDictTranslate("Resistant") & "     " & ivDictTranslate("I") & " = " & ivDictTranslate("Intermediate") & "     " & ivDictTranslate("S") & " = " & ivDictTranslate("Susceptible") & "     NS = " & ivDictTranslate("Non-susceptible")
				.ReportFooterAlignment(1) = 0
				.ReportFooter(2) = ""
				.ReportFooterAlignment(2) = 0
			End If
			
			For I = 1 To UBound(.ReportFooter)
				With txtReportFooter(I - 1)
					.Text = s_clinicalReportFormatTemporary.ReportFooter(I)
					.TextAlign = s_clinicalReportFormatTemporary.ReportFooterAlignment(I)
					' A stored alignment outside 0 to 2 matches no case and leaves the combo
					' unselected.
					Select Case .TextAlign
						Case HorizontalAlignment.Left
							cmbAlignment(I - 1).SelectedIndex = 0
						Case HorizontalAlignment.Right
							cmbAlignment(I - 1).SelectedIndex = 1
						Case HorizontalAlignment.Center
							cmbAlignment(I - 1).SelectedIndex = 2
					End Select
				End With
			Next I
			
			With s_clinicalReportFormatTemporary
				' UBound is 2 after the earlier ReDim, so font slots 1 and 2 go to text boxes 0
				' and 1.
				For I = 1 To UBound(m_ReportFooterFont)
					oControl = txtReportFooter(I - 1)
					SetControlFont(oControl, m_ReportFooterFont(I))
				Next I
			End With
		End With
		
		Exit Sub
		
ErrHandler:
		errMsg(Err, "Form_Load", MODULE_NAME, False, False)
		Exit Sub
		Resume
	End Sub
	
    Private Sub txtReportFooter_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtReportFooter.Enter
        Dim Index As Integer = txtReportFooter.GetIndex(eventSender)

        With txtReportFooter(Index)
            ' Selecting the whole line on entry lets typing replace it at once.
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
End Class
End Namespace
