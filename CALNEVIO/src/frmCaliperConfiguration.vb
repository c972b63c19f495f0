' Lets the user pick a caliper port from radio buttons. LoadCaliperForm checks button 0 when the
' flag is false, or else the button matching the port. The CheckedChanged handler stores the
' checked index, and RetrieveFormOptions maps that index back to the flag and port.
Option Strict Off
Option Explicit On

Namespace CALNEVIO
Friend Class frmCaliperConfiguration
    Inherits System.Windows.Forms.Form

    Private Const MODULE_NAME As String = "frmCaliperConfiguration"
    Private locCommPortSelection As Integer
    ''' <summary>
    ''' Re-entry guard for LoadCaliperForm; it is cleared through ExitSub on both the normal and
    ''' error paths.
    ''' </summary>
    Private br As Boolean

    Sub LoadCaliperForm(ByRef NewCaliperFlag As Boolean, ByRef NewCaliperCommPortNumber As Integer)

        If br Then Exit Sub
        br = True

        On Error GoTo ErrorHandler

        If Not NewCaliperFlag Then
            optCommPort(0).Checked = True
        Else
            optCommPort(NewCaliperCommPortNumber).Checked = True
        End If

ExitSub:
        br = False
        Exit Sub

ErrorHandler:
        Call errMsg(Err, "LoadCaliperForm", MODULE_NAME, False, False)
        Resume ExitSub

    End Sub

    Sub RetrieveFormOptions(ByRef NewCaliperFlag As Boolean, ByRef NewCaliperCommPortNumber As Integer)

        ' An index outside 0 to 4 leaves both ByRef arguments unchanged; index 3, for example,
        ' yields flag True and port 3.
        Select Case locCommPortSelection
            Case 0
                NewCaliperFlag = False
                NewCaliperCommPortNumber = 0
            Case 1 To 4
                NewCaliperFlag = True
                NewCaliperCommPortNumber = locCommPortSelection
        End Select

    End Sub


    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub frmCaliperConfiguration_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Nothing for the moment
    End Sub

    Private Sub optCommPort_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCommPort.CheckedChanged
        ' Unchecking the previous button also raises this event, so only the newly checked one
        ' updates the selection.
        If CBool(eventSender.Checked) Then
            Dim Index As Short = optCommPort.GetIndex(eventSender)
            'Select the appropiate case
            locCommPortSelection = Index
        End If
   
    End Sub

End Class
End Namespace
