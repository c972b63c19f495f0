' Shows the output of a quick data-file analysis, with one list box per report section and a
' section list on the side to switch between them. LoadForm must run before the form loads,
' because it records the report type, sets the section count and creates the list boxes inside the
' output frame. The Load handler then picks fonts, fills in the section names and sizes the boxes,
' and Resize repeats the sizing. Choosing a section shows its box and hides all the others. The
' report type, section count and box list are shared by every handler.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Partial Friend Class DataFields

    ''' <summary>
    ''' Passed to errMsg so that reported errors name this module.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmQuickAnalysisOutput"

    Private m_SpecialReport As String
    ''' <summary>
    ''' One-based section number, taken from the selected index plus one.
    ''' </summary>
    Private m_CurrentOutputSection As Integer
    Private m_NumberOfQuickSections As Integer
    ''' <summary>
    ''' Box i holds section i, counting from zero. LoadForm appends the boxes and the section list
    ''' relies on the same order.
    ''' </summary>
    Public lstQuickAnalysisOutput As New System.Collections.Generic.List(Of ListBox) 'Array of Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray        

    Private Sub QUICKOUT2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TheFontInfo As New FontInfo
        Dim TheScreenFontInfo As New FontInfo
        Dim i As Integer

        Me.WindowState = FormWindowState.Maximized

        ' Only STANDARD and TESSY-EARSS reports get font handling, so SaTScan output keeps the
        ' default list box fonts.
        Select Case m_SpecialReport
            Case "STANDARD", "TESSY-EARSS"

                ' If the printer analysis font has no screen match, a Courier 6 font is defined
                ' and a screen match is looked up for it. Its name then goes to the third box for
                ' STANDARD, or to every box for TESSY-EARSS.
                With TheScreenFontInfo

                    'Check for screen or printer font
                    If Not LookForPrinterOrScreenFont(DataFileFormats.Screen, s_printerAnalysisFont, TheScreenFontInfo, False) Then

                        'Printer font not defined for screen display
                        Call DefineFont(TheFontInfo, "COURIER", 6, s_languageCharacterSet, False, False, False)

                        'Look for screen font of this name
                        Call LookForPrinterOrScreenFont(DataFileFormats.Screen, TheFontInfo, TheScreenFontInfo, False)

                        'Assign name of screen font
                        Select Case m_SpecialReport
                            Case "STANDARD"
                                lstQuickAnalysisOutput(2).Font = VB6.FontChangeName(lstQuickAnalysisOutput(2).Font, TheFontInfo.TheFontName)
                            Case "TESSY-EARSS"
                                For i = 0 To m_NumberOfQuickSections - 1
                                    lstQuickAnalysisOutput(i).Font = VB6.FontChangeName(lstQuickAnalysisOutput(i).Font, TheFontInfo.TheFontName)
                                Next i
                        End Select

                    End If

                End With

        End Select

        ' When a screen font name was found, it replaces the font on every box at two points
        ' larger, so a size 6 font shows as 8.
        If TheScreenFontInfo.TheFontName <> String.Empty Then

            For i = 0 To m_NumberOfQuickSections - 1
                lstQuickAnalysisOutput(i).Font = New Font(TheScreenFontInfo.TheFontName, TheScreenFontInfo.TheFontSize + 2)
            Next i
        End If

        ' Names are added in the same order as the boxes, so list index i selects box i. Only
        ' STANDARD preselects index 0, which raises SelectedIndexChanged and shows section A.
        With lstQuickAnalysisSections
            Select Case m_SpecialReport
                Case "STANDARD"
                    .Items.Add("A - Summary")
                    .Items.Add("B - Data fields")
                    .Items.Add("C - Organisms")
                    .Items.Add("D - Antibiotic results")
                    .Items.Add("E - Microbiological alerts")
                    .Items.Add("F - Low frequency results")
                    .Items.Add("G - Laboratory configuration")
                    .Items.Add("H - Data file configuration")
                    .Items.Add("I - Invalid data")
                    .SelectedIndex = 0
                Case DataFileFormats.SaTScan
                    .Items.Add("A - SaTScan report")
                    .Items.Add("B - SaTScan summary")
                Case "TESSY-EARSS"
                    .Items.Add("A - File Overview")
                    .Items.Add("B - Field Statistics")
                    .Items.Add("C - Field Values")
                    .Items.Add("D - Microbiology statistics (Overall)")
                    .Items.Add("E - Microbiology statistics (By laboratory)")
                    .Items.Add("F - Invalid records")
                    .Items.Add("G - Microbiological alerts")
                    .Items.Add("H - Protocol alerts")
            End Select
        End With

        ' The frame takes 90% of the screen height and the width left beside the sections frame,
        ' less 20. On a 1920x1080 screen with a 200-wide sections frame, the frame is 1700x972 and
        ' each box is 1680x952.
        With fraQuickAnalysisOutput
            .Height = Screen.PrimaryScreen.Bounds.Height * 0.9
            .Width = Screen.PrimaryScreen.Bounds.Width - fraQuickAnalysisSections.Width - 20
            For i = 0 To m_NumberOfQuickSections - 1
                lstQuickAnalysisOutput(i).Width = .Width - 20
                lstQuickAnalysisOutput(i).Height = .Height - 20
            Next i
        End With

    End Sub

    'V7.1.2200
    Public Sub LoadForm(ByRef TheSpecialReport As String)

        ' This static flag stops a nested call from running while one is in progress. Both the
        ' normal path and the error path clear it at ExitSub.
        Static AlreadyHere As Boolean
        Dim i As Integer
        Dim lstBox As ListBox

        If AlreadyHere Then Exit Sub
        AlreadyHere = True

        On Error GoTo ErrHandler

        m_SpecialReport = TheSpecialReport

        lblReportName.Text = String.Empty

        ' Any other report type jumps straight to ExitSub and creates no boxes.
        Select Case m_SpecialReport
            Case "STANDARD"
                m_NumberOfQuickSections = 10
            Case DataFileFormats.SaTScan
                m_NumberOfQuickSections = 3
            Case "TESSY-EARSS"
                m_NumberOfQuickSections = 8   'V7.1.2200
                lblReportName.Text = "TESSy file summary"  'V7.1.2200
            Case Else
                GoTo ExitSub
        End Select

        ' Each box starts at a fixed design size at (6,19). The Load and Resize handlers stretch
        ' it to fill the frame later.
        For i = 0 To m_NumberOfQuickSections - 1
            lstBox = New ListBox    'V7.0.6148
            lstQuickAnalysisOutput.Add(lstBox) 'V7.0.6148
            lstQuickAnalysisOutput(i).Visible = True
            lstQuickAnalysisOutput(i).Parent = fraQuickAnalysisOutput
            lstQuickAnalysisOutput(i).Left = 6
            lstQuickAnalysisOutput(i).Top = 19
            lstQuickAnalysisOutput(i).Width = 412
            lstQuickAnalysisOutput(i).Height = 275
        Next i

ExitSub:
        AlreadyHere = False
        Exit Sub

ErrHandler:
        Dim y As String
        y = Err.Description
        Call errMsg(Err, "LoadForm", MODULE_NAME, False, False)
        Resume ExitSub
        Resume
    End Sub

    ''' <summary>
    ''' Sizes are taken from the screen, not from the form, so the frame and boxes keep the same
    ''' size however the form is resized.
    ''' </summary>
    Private Sub QUICKOUT2_Resize(ByVal sender As System.Object,
                                 ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim i As Integer

        With fraQuickAnalysisOutput
            .Height = Screen.PrimaryScreen.Bounds.Height * 0.9
            .Width = Screen.PrimaryScreen.Bounds.Width - fraQuickAnalysisSections.Width - 20
            For i = 0 To m_NumberOfQuickSections - 1
                lstQuickAnalysisOutput(i).Width = .Width - 20
                lstQuickAnalysisOutput(i).Height = .Height - 20
            Next i
        End With

    End Sub

    ''' <summary>
    ''' Turns the selected section index into the one-based m_CurrentOutputSection, then shows that
    ''' box scrolled back to its first line and hides every other box.
    ''' </summary>
    Private Sub DisplayQuickAnalysisSection()

        Dim i As Integer

        With lstQuickAnalysisSections
            m_CurrentOutputSection = .SelectedIndex + 1
            With lstQuickAnalysisOutput(m_CurrentOutputSection - 1)
                .TopIndex = 0
                .Visible = True
            End With
        End With

        For i = 0 To m_NumberOfQuickSections - 1
            If i <> m_CurrentOutputSection - 1 Then lstQuickAnalysisOutput(i).Visible = False
        Next i

    End Sub

    Private Sub lstQuickAnalysisSections_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstQuickAnalysisSections.SelectedIndexChanged
        Call DisplayQuickAnalysisSection()
    End Sub

    ''' <summary>
    ''' Refreshes and closes the form, and reports any error through errMsg.
    ''' </summary>
    Private Sub cmdAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAction.Click

        On Error GoTo ErrHandler

        Me.Refresh()
        Me.Close()
        Exit Sub

ErrHandler:
        Call errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)
        Exit Sub
    End Sub


End Class
End Namespace
