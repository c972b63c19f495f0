' Edits the shared g_AnalysisAlerts settings through a dialog. On load, each Boolean setting
' becomes a checkbox state and each uncommon-percentage value fills a numbered text box. The
' dependent controls are then enabled or disabled from the two show checkboxes, and changes to
' either checkbox re-run the same logic. Button 0 parses the text boxes, copies every control back
' into g_AnalysisAlerts and closes the form. Button 1 closes without storing anything.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Friend Class frmAnalysisAlerts
    Inherits System.Windows.Forms.Form
    '--------------------------------------------------------------------------------
    ' MODULE: frmAnalysisAlerts
    ' FUNCTION: Alert options screen
    '--------------------------------------------------------------------------------

    Const MODULE_NAME As String = "frmAnalysisAlert"

    ''' <summary>
    ''' Set while GetAnalysisAlerts runs so that a nested call returns at once; it is cleared at
    ''' ExitHere, which the error handler also resumes to.
    ''' </summary>
    Dim mbAlreadyInGetAnalysisAlerts As Boolean
    ''' <summary>
    ''' Set while LoadForm runs so that a nested call returns at once.
    ''' </summary>
    Dim mbAlreadyInLoadForm As Boolean

    Public Sub GetAnalysisAlerts()
        'Purpose: Code wrapper and reentrance logic.

        'no reentrance to this code, please...
        If mbAlreadyInGetAnalysisAlerts Then Exit Sub
        mbAlreadyInGetAnalysisAlerts = True

        On Error GoTo ErrorHandler

ExitHere:
        'no reentrance to this code, please...
        mbAlreadyInGetAnalysisAlerts = False

        Exit Sub

ErrorHandler:
        ' Resume ExitHere clears the reentrance flag before the method leaves, so later calls are
        ' not blocked.
        Call errMsg(Err, "GetAnalysisAlerts", MODULE_NAME, False, False)
        Resume ExitHere
        Resume

    End Sub


    Public Sub LoadForm()
        'Purpose: Code wrapper and reentrance logic.
        '
        'Parameters: None

        'no reentrance to this code, please...
        If mbAlreadyInLoadForm Then Exit Sub
        mbAlreadyInLoadForm = True

        On Error GoTo ErrorHandler

ExitHere:
        'no reentrance to this code, please...
        mbAlreadyInLoadForm = False

        Exit Sub

ErrorHandler:
        Call errMsg(Err, "LoadForm", MODULE_NAME, False, False)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Also fires when Load assigns a different state, so the enabled controls follow the stored
    ''' setting.
    ''' </summary>
    Private Sub chkShowLowFrequencyAlerts_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowLowFrequencyAlerts.CheckStateChanged
        UpdateAlertBoxes()
    End Sub

    ''' <summary>
    ''' Enabling only controls whether the user can edit; cmdAction_Click reads CheckState and Text
    ''' from disabled controls too, so their values are still saved.
    ''' </summary>
    Private Sub UpdateAlertBoxes()

        ' update priority checkboxes
        Dim i As Integer
        For i = 0 To 2
            chkAlertPriority(i).Enabled = (chkShowMicrobiologicalAlerts.CheckState = System.Windows.Forms.CheckState.Checked)
        Next i

        ' update alert type checkboxes
        For i = 0 To 7
            chkAlert(i).Enabled = (chkShowMicrobiologicalAlerts.CheckState = System.Windows.Forms.CheckState.Checked)
        Next i

        ' Frequency options
        For i = 1 To 3
            With txtBacTrackPerct(i)
                ' CheckState 1 is Checked; disabled boxes take the form's background so they look
                ' inactive, and become white again when re-enabled.
                .Enabled = (chkShowLowFrequencyAlerts.CheckState = 1)
                If .Enabled Then .BackColor = System.Drawing.Color.White Else .BackColor = .FindForm.BackColor
            End With
        Next
    End Sub

    Private Sub chkShowMicrobiologicalAlerts_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowMicrobiologicalAlerts.CheckStateChanged
        UpdateAlertBoxes()
    End Sub

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        ' Index 0 stores the settings before closing; index 1 falls through to Close without
        ' storing.
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
        'Parameters: None

        On Error GoTo ErrorHandler

        Dim lCtr As Integer

        Select Case Index

            Case 0

                ' Sized to match the global array; element 0 is never filled or copied, since both
                ' loops start at 1.
                Dim nPerct(UBound(g_AnalysisAlerts.BacTrackUncommonPerct)) As Short
                For lCtr = 1 To UBound(nPerct)
                    nPerct(lCtr) = CShort(txtBacTrackPerct(lCtr).Text)
                Next

                With g_AnalysisAlerts
                    .ShowMicrobiologicalAlerts = (chkShowMicrobiologicalAlerts.CheckState = 1)
                    .ShowLowFrequencyAlerts = (chkShowLowFrequencyAlerts.CheckState = 1)
                    .ShowInvalidData = (chkShowInvalidData.CheckState = 1)
                    .HighPriority = (chkAlertPriority(0).CheckState = 1)
                    .MediumPriority = (chkAlertPriority(1).CheckState = 1)
                    .LowPriority = (chkAlertPriority(2).CheckState = 1)
                    .QualityControl = (chkAlert(0).CheckState = 1)
                    .ImportantSpecies = (chkAlert(1).CheckState = 1)
                    .ImportantResistance = (chkAlert(2).CheckState = 1)
                    .SaveIsolate = (chkAlert(3).CheckState = 1)
                    .SendToReferenceLaboratory = (chkAlert(4).CheckState = 1)
                    .InfectionControl = (chkAlert(5).CheckState = 1)
                    .TherapyComment = (chkAlert(6).CheckState = 1)
                    .OtherAlert = (chkAlert(7).CheckState = 1)

                    For lCtr = 1 To UBound(.BacTrackUncommonPerct)
                        ' CShort rounds half to even, so "4.5" stores 4 and "5.5" stores 6. Empty
                        ' or non-numeric text, or a value over 32767, raises an error in the loop
                        ' before this block, before any setting is stored, and the form stays open.
                        .BacTrackUncommonPerct(lCtr) = nPerct(lCtr)
                    Next

                End With

            Case 1
                'Do nothing here

        End Select

        ' Reached only when no error was raised, because the handler below does not call Close.
        Me.Close()

ExitHere:
        Exit Sub

ErrorHandler:
        ' Execution ends here after reporting, so a bad percentage leaves the dialog open for
        ' correction.
        Call errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub frmAnalysisAlerts_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo ErrorHandler

        Dim i As Integer

        With g_AnalysisAlerts
            ' CInt(True) is -1 in Visual Basic, so Math.Abs turns it into 1 (Checked), while False
            ' gives 0 (Unchecked).
            chkShowMicrobiologicalAlerts.CheckState = Math.Abs(CInt(.ShowMicrobiologicalAlerts))
            chkShowLowFrequencyAlerts.CheckState = Math.Abs(CInt(.ShowLowFrequencyAlerts))
            chkShowInvalidData.CheckState = Math.Abs(CInt(.ShowInvalidData))

            chkAlertPriority(0).CheckState = Math.Abs(CInt(.HighPriority))
            chkAlertPriority(1).CheckState = Math.Abs(CInt(.MediumPriority))
            chkAlertPriority(2).CheckState = Math.Abs(CInt(.LowPriority))

            chkAlert(0).CheckState = Math.Abs(CInt(.QualityControl))
            chkAlert(1).CheckState = Math.Abs(CInt(.ImportantSpecies))
            chkAlert(2).CheckState = Math.Abs(CInt(.ImportantResistance))
            chkAlert(3).CheckState = Math.Abs(CInt(.SaveIsolate))
            chkAlert(4).CheckState = Math.Abs(CInt(.SendToReferenceLaboratory))
            chkAlert(5).CheckState = Math.Abs(CInt(.InfectionControl))
            chkAlert(6).CheckState = Math.Abs(CInt(.TherapyComment))
            chkAlert(7).CheckState = Math.Abs(CInt(.OtherAlert))

            ' Text box i shows setting i; for example, a stored 5 displays as "5".
            ' UpdateAlertBoxes enables or disables text boxes 1 to 3.
            For i = 1 To UBound(.BacTrackUncommonPerct)
                txtBacTrackPerct(i).Text = CStr(.BacTrackUncommonPerct(i))
            Next
        End With

        ' enable or disable the alert options based on the show checkboxes
        UpdateAlertBoxes()

ExitHere:
        Exit Sub

ErrorHandler:
        ' An error in the block above leaves the remaining controls at their designer values and
        ' skips UpdateAlertBoxes, but the form still opens.
        Call errMsg(Err, "Form_Load", MODULE_NAME, False, False)

    End Sub

    ''' <summary>
    ''' Selecting the whole text on focus lets typing replace the old percentage instead of
    ''' appending to it.
    ''' </summary>
    Private Sub txtBacTrackPerct_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBacTrackPerct.Enter
        Dim Index As Integer = txtBacTrackPerct.GetIndex(eventSender)
        With txtBacTrackPerct(Index)
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
End Class
End Namespace
