' A menu form for antibiotic breakpoints that opens child dialogs for general or species
' breakpoints, opens the additional rules dialog, and runs a breakpoint update after the user
' confirms. Each breakpoint button belongs to a control array, and its index picks the test
' method: 0 for disk diffusion, 1 for MIC and Etest. On load the form asks GetTestMethods which
' methods are allowed and disables the controls for any method that is not. Errors in the handlers
' go to errMsg with the routine name.
Option Strict Off
Option Explicit On

Namespace CALNEVIO
Friend Class frmAbxBreakpoints
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Passed to errMsg so that reported errors name this form.
	''' </summary>
	Const MODULE_NAME As String = "frmAbxBreakpoints"
	
	Private Sub cmdAdditionalRules_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdditionalRules.Click

        On Error GoTo SubError

        ' Using disposes the child dialog once its modal session ends, so each click builds a
        ' fresh instance.
        Using frm = New ExpertInterpretationRules()

            FormHelper.ShowModalChild(Me, frm)

        End Using

        Exit Sub

SubError:
        errMsg(Err, "cmdAdditionalRules_Click", MODULE_NAME, False, False)

    End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		
		On Error GoTo SubError
		
        Me.Close()
		
		Exit Sub
		
SubError: 
		errMsg(Err, "cmdClose_Click", MODULE_NAME, False, False)
		
	End Sub
	
    Private Sub cmdGeneralBreakpoints_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGeneralBreakpoints.Click
        ' GetIndex returns the position of the clicked button in its control array, which is the
        ' same index the load routine enables or disables.
        Dim Index As Integer = cmdGeneralBreakpoints.GetIndex(eventSender)

        On Error GoTo SubError

        Using frm = New frmAbxBreakpointsGeneral()

            ' The breakpoints are loaded before the form is shown, so the dialog opens already
            ' holding the chosen method's data.
            frm.LoadGeneralBreakpointsForm(Index)
            FormHelper.ShowModalChild(Me, frm)
        End Using

        Exit Sub

SubError:
        errMsg(Err, "cmdGeneralBreakpoints_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub cmdSpeciesBreakpoints_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSpeciesBreakpoints.Click
        Dim Index As Integer = cmdSpeciesBreakpoints.GetIndex(eventSender)

        On Error GoTo SubError

        Using frm = New frmAbxBreakpointsSpecies()

            ' Same index scheme as the general breakpoints button: 0 for disk diffusion, 1 for MIC
            ' and Etest.
            frm.LoadSpeciesBreakpointsForm(Index)
            FormHelper.ShowModalChild(Me, frm)
        End Using

        Exit Sub

SubError:
        errMsg(Err, "cmdSpeciesBreakpoints_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub cmdUpdateBreakpoints_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateBreakpoints.Click
        Dim ResponseText As String

        ResponseText = ivDictTranslate("Do you want to update the antibiotic breakpoints?")
        ' DefaultButton2 makes No the default, so pressing Enter does not start an update.
        Select Case MsgBox(ResponseText, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing)
            Case MsgBoxResult.Yes
                'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior.
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                'update breakpoints
                If UpdateBreakpoints Then
                    'the update was successful
                    ResponseText = ivDictTranslate("The update was successful.") & vbCr & vbCr
                    ResponseText = ResponseText & ivDictTranslate("Compare the breakpoints defined by CALNEVIO to the breakpoints used in your laboratory.") & vbCr & vbCr
                    ResponseText = ResponseText & ivDictTranslate("Make any necessary changes.")

                    ' The wait cursor stays on while this message is open and is reset just after
                    ' it; the reset after End Select also covers a failed update and a No answer.
                    MsgBox(ResponseText, MsgBoxStyle.Information, Nothing)
                    'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior.
                    Me.Cursor = System.Windows.Forms.Cursors.Arrow
                Else
                    'the update failed
                    MsgBox(ivDictTranslate("The update was not successful.") & "  " & ivDictTranslate("Review the antibiotic breakpoints."), MsgBoxStyle.Exclamation, Nothing)
                End If
            Case MsgBoxResult.No
                'do nothing
        End Select

        'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior.
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
    End Sub
	
    Private Sub frmAbxBreakpoints_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim DiskDiff As Boolean
        Dim MicEtest As Boolean
        Dim TestsDefined As Boolean

        On Error GoTo SubError

        'UPGRADE_WARNING: Form property frmAbxBreakpoints.WindowState has a new behavior.
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

        'Check if disk diffusion and/or MIC is allowed
        Call GetTestMethods(DiskDiff, MicEtest, TestsDefined)

        'If disk diff is not allowed, disable the buttons
        If Not DiskDiff Then
            ' Index 0 of the label and button arrays is disk diffusion; disabling them blocks
            ' editors for a method that is not allowed.
            lblEditTestMethod(0).Enabled = False
            cmdGeneralBreakpoints(0).Enabled = False
            cmdSpeciesBreakpoints(0).Enabled = False
        End If

        'If Mic and Etest is not allowed, disable the buttons
        If Not MicEtest Then
            ' Index 1 covers MIC and Etest, and disabling it works the same way as the disk
            ' diffusion block above.
            lblEditTestMethod(1).Enabled = False
            cmdGeneralBreakpoints(1).Enabled = False
            cmdSpeciesBreakpoints(1).Enabled = False
        End If

        Exit Sub

SubError:
        ' Errors here are reported under the name Form_Load, not under the handler's own name.
        errMsg(Err, "Form_Load", MODULE_NAME, False, False)

    End Sub
End Class
End Namespace
