' Part of the output form that prints the analysis heading and box from the form's stored
' statistics in an eight-point line-printer font, and sends clicks on the indexed print buttons to
' SaveToFile.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop

Namespace CALNEVIO
Partial Friend Class frmOutputBox
	Inherits System.Windows.Forms.Form
	
    Private Sub PrintGraphToPrinter()

        'Print a line graph to the printer.

        Dim FontInfo As FontInfo
        FontInfo = New FontInfo

        'Set output font
        On Error GoTo PrintGraphToPrinter_Error

        modReports.DefineFont(FontInfo, "LINEPRINTER", 8, g_LanguageCharacterSet, False, False, False)
        ' DefineFont must fill FontInfo first, because SetPrinterFont applies it to the shared
        ' analysis printer font.
        modReports.SetPrinterFont(g_PrinterAnalysisFont, FontInfo)

        'print heading and box
        If Not modReports.OutputHeading(m_PrintPart, m_AnalysisOrganismText, m_PerctRes, m_PerctInt, m_PerctSusc, m_PerctUnk, m_PerctNonSusc, m_ProfileAbxHeadings, m_NumIsolates, m_GraphTot, m_RegressTot, m_Beta0, m_Beta1, m_RegressionR, "ANALYSIS") Then
            Exit Sub

        End If

PrintGraphToPrinter_Resume:
        Exit Sub
PrintGraphToPrinter_Error:
        ' Any error reports through errMsg, then Resume clears it and exits normally.
        modMiscellaneous.errMsg(Err, "PrintGraphToPrinter", MODULE_NAME, False, False)
        Resume PrintGraphToPrinter_Resume
    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        ' GetIndex finds which cmdPrint array button raised the click.
        Dim Index As Integer = cmdPrint.GetIndex(eventSender)
        SaveToFile(Index)
    End Sub

End Class
End Namespace
