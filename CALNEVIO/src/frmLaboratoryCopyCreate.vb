' Collects the country, name and code for a new laboratory, shows the configuration file name
' built from them, and returns the results through public fields. The caller sets p_CopyOrCreate
' before the form loads. Load clears the outputs and adapts the layout to that mode. Focus and
' selection handlers refresh the working fields through DisplayNewConfigFileName. OK checks those
' fields and any existing configuration file, then copies them to the p_ fields and sets
' p_MakeNewLaboratory; Cancel closes without setting them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Namespace CALNEVIO
Friend Class frmLaboratoryCopyCreate
	Inherits System.Windows.Forms.Form
	
	Const MODULE_NAME As String = "frmLaboratoryCopyCreate"
	
	''' <summary>
	''' Read in Load. "COPY" shows the current laboratory and preselects its country. The five
	''' import modes hide the laboratory info frame, and any other value leaves the layout as
	''' designed.
	''' </summary>
	Public p_CopyOrCreate As String
	'True if the user wants to create a new laboratory
	Public p_MakeNewLaboratory As Boolean
	''' <summary>
	''' These outputs are cleared in Load and filled only when OK passes every check.
	''' </summary>
	Public p_NewLaboratoryName As String
	Public p_NewCountryCode As String
	Public p_NewLaboratoryCode As String
	
	''' <summary>
	''' Working copies, rebuilt from the controls on each refresh.
	''' </summary>
	Private m_NewLaboratoryName As String
	Private m_NewCountryCode As String
	Private m_NewLaboratoryCode As String
	
	''' <summary>
	''' The country code comes from lblCountryCode, not the combo, so the label must be set first.
	''' For example, country "12" and code "345" give "lab12.345", which is passed through
	''' SmartLowerCase for display.
	''' </summary>
	Private Sub DisplayNewConfigFileName()
		Dim sConfig As String
		
		m_NewCountryCode = lblCountryCode.Text
		m_NewLaboratoryName = VB.Trim(txtLaboratoryName.Text)
		m_NewLaboratoryCode = VB.Trim(SmartUpperCase(txtLaboratoryCode.Text))
		sConfig = "lab" & m_NewCountryCode & "." & m_NewLaboratoryCode
		lblConfigurationFile.Text = ivDictTranslate("Configuration file") & ":  " & SmartLowerCase(sConfig)
		
	End Sub
	
	Private Sub cmbCountryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCountryName.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is chosen. The item's ItemData is the index into
        ' g_CountryCodes.
        If cmbCountryName.SelectedIndex >= 0 Then
            lblCountryCode.Text = g_CountryCodes(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cmbCountryName, cmbCountryName.SelectedIndex))
            DisplayNewConfigFileName()
        End If
	End Sub
	
	Private Sub cmbCountryName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCountryName.Leave
        ' Repeats the same refresh when focus leaves the combo, keeping the label and file name in
        ' step.
        If cmbCountryName.SelectedIndex >= 0 Then
            lblCountryCode.Text = g_CountryCodes(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cmbCountryName, cmbCountryName.SelectedIndex))
            DisplayNewConfigFileName()
        End If
	End Sub
	
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
		' In the control array, index 0 is OK and 1 is Cancel.
		Dim Index As Short = cmdAction.GetIndex(eventSender)
		Dim outFileName As String
        Dim sMessage As String
        Dim Boln As Boolean

		On Error GoTo ErrorHandler
		
		' Refreshing first means the checks see the current text even when a Leave event has not
		' fired.
		Call DisplayNewConfigFileName()
		
		Select Case Index
			Case 0 'OK
				' The checks run in order: country, name, then code. The first empty field gets a
				' warning and focus, and the form stays open.
				If m_NewCountryCode = "" Then
					sMessage = ivDictTranslate("You must enter a country code.")
					Call warningMsg(sMessage)
					Call cmbCountryName.Focus()

				ElseIf m_NewLaboratoryName = "" Then 
					sMessage = ivDictTranslate("You must enter a laboratory name.")
					Call warningMsg(sMessage)
					Call txtLaboratoryName.Focus()
                ElseIf m_NewLaboratoryCode = "" Then
                    sMessage = ivDictTranslate("You must enter a laboratory code.")
                    Call warningMsg(sMessage)
                    Call txtLaboratoryCode.Focus()
                Else 'check for configruation file
                    outFileName = MakeConfigFileName(m_NewCountryCode, m_NewLaboratoryCode)
                    If FileExists(g_ApplicationConfigPath, outFileName, True, Boln) = True Then
                        ' If ReplaceFile returns False, the form stays open and the outputs stay
                        ' unset.
                        If Not ReplaceFile(g_ApplicationConfigPath, outFileName, True) Then Exit Sub
                    End If
                    p_NewCountryCode = m_NewCountryCode
                    p_NewLaboratoryName = m_NewLaboratoryName
                    p_NewLaboratoryCode = m_NewLaboratoryCode
                    p_MakeNewLaboratory = True
                    Me.Close() 'Unload Me
                End If
            Case 1 'cancel
                Me.Close() 'Unload Me
        End Select

        Exit Sub

ErrorHandler: 
		' Errors are reported and the form stays open.
		Call errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)
	End Sub
	
    Private Sub frmLaboratoryCopyCreate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The static flag blocks re-entry during loading. Resume Done clears it even after an
        ' error.
        Static fInitializing As Boolean
        If fInitializing Then Exit Sub
        fInitializing = True

        On Error GoTo ErrorHandler
        p_NewCountryCode = ""
        p_NewLaboratoryName = ""
        p_NewLaboratoryCode = ""

        Call FillCountryLists(cmbCountryName)
        Select Case p_CopyOrCreate
            Case "COPY"
                lblCountryName.Text = Laboratory.CountryName
                lblLaboratoryName.Text = Laboratory.LaboratoryName
                lblLaboratoryCode.Text = Laboratory.LaboratoryCode
                With Laboratory
                    Call SetCountryCodeDisplay(.CountryCode, cmbCountryName)
                End With

            Case "LABFROMDATA", "EARSSLAB", "TESSYLAB", "ELRETIALAB", "GLASSLAB"
                fraLaboratoryInfo.Visible = False
                With fraConfiguration
                    .Top = fraLaboratoryInfo.Top
                    ' Buttons sit below the configuration frame with a gap of half a button
                    ' height, worked in twips. For example, top 100, height 1000 and button 300
                    ' give 1250.
                    cmdAction(0).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) + VB6.PixelsToTwipsY(.Height) + VB6.PixelsToTwipsY(cmdAction(0).Height) \ 2)
                    cmdAction(1).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) + VB6.PixelsToTwipsY(.Height) + VB6.PixelsToTwipsY(cmdAction(0).Height) \ 2)
                    ' The form is sized to end 55 pixels below the buttons.
                    Me.Height = cmdAction(0).Bottom + 55
                End With

                ' "EARSSLAB" has no case here, so it keeps the default caption.
                Select Case p_CopyOrCreate
                    Case "LABFROMDATA"
                        Text = ivDictTranslate("Create a laboratory from a data file")

                    Case "TESSYLAB"
                        Text = ivDictTranslate("Create a new TESSy laboratory")

                    Case "ELRETIALAB"
                        Text = ivDictTranslate("Create a new CALNEVIO-Elretia laboratory")

                    Case "GLASSLAB"
                        Text = ivDictTranslate("Create a new GLASS laboratory")

                End Select

        End Select
Done:
        fInitializing = False
        Exit Sub
ErrorHandler:
        Call errMsg(Err, "Form_Load", MODULE_NAME, False, False)
        Resume Done
    End Sub

    Private Sub txtLaboratoryCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLaboratoryCode.Enter
        Call HighLightTextBox(txtLaboratoryCode)
    End Sub

    Private Sub txtLaboratoryCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLaboratoryCode.Leave
        ' Refreshes the shown file name once the user leaves the code box.
        Call DisplayNewConfigFileName()
    End Sub

    Private Sub txtLaboratoryName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLaboratoryName.Enter
        Call HighLightTextBox(txtLaboratoryName)
    End Sub
End Class
End Namespace
