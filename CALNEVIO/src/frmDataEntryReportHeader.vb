' Edits a clinical report header: four heading lines, each with its own text, alignment and font,
' plus a begin-report number from 1 to 10. On load the form copies the font and alignment arrays
' of s_clinicalReportFormatTemporary into m_ReportHeadingFont and m_ReportHeadingAlignment, then
' fills the text boxes and combo boxes from that record. The alignment combos and font buttons
' change the module arrays and text boxes. The record gets the edited values only when cmdAction
' index 0 is clicked, while index 1 closes without writing them. Heading arrays use subscripts 1
' to 4 for control indexes 0 to 3.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Friend Class frmDataEntryReportHeader
    Inherits System.Windows.Forms.Form

    Const MODULE_NAME As String = "frmDataEntryReportHeader"

    ''' <summary>
    ''' Working copy of the per-line heading fonts. Subscripts 1 to 4 are used and element 0 is
    ''' ignored.
    ''' </summary>
    Private m_ReportHeadingFont() As FontInfo

    ''' <summary>
    ''' Working copy of the per-line alignments as HorizontalAlignment values (0 Left, 1 Right, 2
    ''' Center). Subscripts 1 to 4 are used.
    ''' </summary>
    Private m_ReportHeadingAlignment() As Integer

    Private Sub SetControlFont(ByRef TheControl As System.Windows.Forms.Control, ByRef TheFont As FontInfo)
        Dim bRetVal As Boolean

        Dim eOutputDevice As FontInfo
        Dim eRetFont As FontInfo
        Dim eScrnFont As FontInfo

        ' Any failing lookup is skipped and the next line runs.
        On Error Resume Next 'Continue silently
        eRetFont = New FontInfo

        eScrnFont = New FontInfo

        ' Looks for a screen font in a fixed order: the requested font first, then
        ' s_printerReportFont, then a 10-point TIMES font in s_languageCharacterSet. The first
        ' match lands in eScrnFont.
        If LookForPrinterOrScreenFont(DataFileFormats.Screen, TheFont, eScrnFont, False) Then
            bRetVal = True
        ElseIf LookForPrinterOrScreenFont(DataFileFormats.Screen, s_printerReportFont, eScrnFont, False) Then
            bRetVal = True
        Else
            Call DefineFont(eOutputDevice, "TIMES", 10, s_languageCharacterSet, False, False, False)

            If LookForPrinterOrScreenFont(DataFileFormats.Screen, eOutputDevice, eScrnFont, False) Then
                bRetVal = True
            End If
        End If
    End Sub

    Private Sub cmbAlignment_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAlignment.SelectedIndexChanged
        Dim Index As Integer = cmbAlignment.GetIndex(eventSender)
        With cmbAlignment.Item(Index)
            ' The ItemData set in Load (0, 1, 2) equals the HorizontalAlignment value. For
            ' example, choosing Center in combo 2 stores 2 in m_ReportHeadingAlignment(3).
            m_ReportHeadingAlignment(Index + 1) = VB6.GetItemData(cmbAlignment.Item(Index), .SelectedIndex)
        End With
        txtReportHeading.Item(Index).TextAlign = CType(m_ReportHeadingAlignment(Index + 1), System.Windows.Forms.HorizontalAlignment)
    End Sub

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
        On Error GoTo PROC_ERR
        Dim lCtr As Integer

        Select Case Index

            Case 0
                With s_clinicalReportFormatTemporary
                    ' Val yields 0 for non-numeric text, so an empty combo stores 0.
                    .BeginReport = CInt(Val(Me.cmbBeginReport.Text))

                    ' Clears all headings and leaves subscripts 0 to 4. The loop below refills 1
                    ' to 4 from text boxes 0 to 3.
                    ReDim .ReportHeading(4)

                    ' Copies the working arrays into the record so later edits on this form cannot
                    ' reach it.
                    .ReportHeadingFont = m_ReportHeadingFont.ToArray()

                    .ReportHeadingAlignment = m_ReportHeadingAlignment.ToArray()

                    For lCtr = 1 To UBound(.ReportHeading)
                        .ReportHeading(lCtr) = Me.txtReportHeading.Item(lCtr - 1).Text
                    Next
                End With

                Me.Close()

            Case 1

                'NB: user cancels
                Me.Close()

        End Select

        Exit Sub

PROC_ERR:
        Call errMsg(Err, "cmdActionClick", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    Private Sub cmdSelectFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectFont.Click
        Dim Index As Integer = cmdSelectFont.GetIndex(eventSender)
        On Error Resume Next

        Dim eRptFont As FontInfo
        ' The text box at Index maps to font subscript Index + 1.
        eRptFont = m_ReportHeadingFont(Index + 1)
        Dim bCancel As Boolean

        If Not bCancel Then
            m_ReportHeadingFont(Index + 1) = eRptFont
            ' Reapplies the stored font to the text box and repaints the form.
            Call SetControlFont(txtReportHeading(Index), eRptFont)
            Me.Refresh()
        End If

        Exit Sub

PROC_ERR:
        Call errMsg(Err, "cmdSelectFont", MODULE_NAME, False, False)

    End Sub

    Private Sub frmDataEntryReportHeader_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim blnHaveInstrumentReport As Boolean

        Dim lCtr As Integer
        Dim lBeginReport As Integer

        With Me

            On Error GoTo PROC_ERR

            ' Each of the four alignment combos gets Left, Right and Center in that order. Their
            ' translated text may vary, but their ItemData matches the HorizontalAlignment value.
            For lCtr = 0 To 3
                With cmbAlignment.Item(lCtr)
                    .Items.Add(ivDictTranslate("Left"))
                    VB6.SetItemData(Me.cmbAlignment.Item(lCtr), .Items.Count - 1, 0)

                    .Items.Add(ivDictTranslate("Right"))
                    VB6.SetItemData(Me.cmbAlignment.Item(lCtr), .Items.Count - 1, 1)

                    .Items.Add(ivDictTranslate("Center"))
                    VB6.SetItemData(Me.cmbAlignment.Item(lCtr), .Items.Count - 1, 2)
                End With
            Next

            '---Fill comboboxes

            With .cmbBeginReport
                .Items.Clear()

                For lCtr = 1 To 10
                    .Items.Add(CStr(lCtr))
                Next lCtr
            End With

            With s_clinicalReportFormatTemporary
                lBeginReport = CInt(Val(CStr(.BeginReport)))
                With cmbBeginReport
                    ' A stored value outside 1 to 10 shows 2. For example, a BeginReport of 0 or
                    ' 15 displays "2".
                    If lBeginReport >= 1 And lBeginReport <= 10 Then
                        .Text = CStr(lBeginReport)
                    Else
                        .Text = CStr(2)
                    End If
                End With

                ' Guarantees subscripts 1 to 4 exist in all three arrays. Any existing values are
                ' kept.
                ReDim Preserve .ReportHeading(4)

                ReDim Preserve .ReportHeadingFont(4)

                ReDim Preserve .ReportHeadingAlignment(4)

                ' The module copies are taken before blank lines get their Center default below.
                ' Setting SelectedIndex later raises cmbAlignment_SelectedIndexChanged, which
                ' writes the displayed alignment back into m_ReportHeadingAlignment.
                m_ReportHeadingFont = .ReportHeadingFont.ToArray()

                m_ReportHeadingAlignment = .ReportHeadingAlignment.ToArray()

                For lCtr = 1 To UBound(.ReportHeading)
                    If Trim(.ReportHeading(lCtr)) <> "" Then
                        blnHaveInstrumentReport = True
                    Else
                        .ReportHeadingAlignment(lCtr) = System.Windows.Forms.HorizontalAlignment.Center
                    End If
                Next

                If Not blnHaveInstrumentReport Then
                    .ReportHeading(1) = UCase(Laboratory.LaboratoryName)
                    .ReportHeadingAlignment(1) = System.Windows.Forms.HorizontalAlignment.Center
                End If

                'NB: .ReportHeadingAlignment() and ReportHeadingFont() array subscript starts at 1 (do not change!)
                For lCtr = 1 To UBound(.ReportHeading)
                    With txtReportHeading.Item(lCtr - 1)
                        .Text = s_clinicalReportFormatTemporary.ReportHeading(lCtr)

                        'NB: .ReportHeadingAlignment() and ReportHeadingFont() array subscript starts at 1 (do not change!)
                        .TextAlign = CType(s_clinicalReportFormatTemporary.ReportHeadingAlignment(lCtr), System.Windows.Forms.HorizontalAlignment)
                        ' Selects the combo entry whose position matches the Left, Right, Center
                        ' order added above.
                        Select Case .TextAlign
                            Case System.Windows.Forms.HorizontalAlignment.Left
                                cmbAlignment.Item(lCtr - 1).SelectedIndex = 0
                            Case System.Windows.Forms.HorizontalAlignment.Right
                                cmbAlignment.Item(lCtr - 1).SelectedIndex = 1
                            Case System.Windows.Forms.HorizontalAlignment.Center
                                cmbAlignment.Item(lCtr - 1).SelectedIndex = 2
                        End Select
                    End With
                Next
            End With


            With s_clinicalReportFormatTemporary
                ' Applies the font for subscripts 1 to 4 to text boxes 0 to 3.
                For lCtr = 1 To UBound(m_ReportHeadingFont)
                    Call SetControlFont(txtReportHeading.Item(lCtr - 1), m_ReportHeadingFont(lCtr))
                Next lCtr

            End With

        End With

        Exit Sub

PROC_ERR:
        Call errMsg(Err, "Form_Load", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    Private Sub txtReportHeading_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtReportHeading.Enter
        Dim Index As Integer = txtReportHeading.GetIndex(eventSender)
        ' Selects the whole heading on focus, so typing replaces it.
        With txtReportHeading.Item(Index)
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
End Class
End Namespace
