' Asks the user for one configuration choice and hands back a short code for it. The caller passes
' a key ("GUIDELINES", "ANTIBIOTIC CODES" or "CEFOXITIN") to LoadForm before the form loads. The
' Load handler reads that key to set the prompt and fill cmbGuidelines. OK turns the chosen entry
' into a code in m_ConfigurationSelection, and Cancel clears it. The caller reads the result
' afterwards through RetrieveFormOptions.
Option Strict Off
Option Explicit On
Namespace CALNEVIO
Friend Class frmGetConfigurationDetail
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Passed to errMsg so that error reports name this module.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmGetGuidelines"
    'Current configuration
    Private Property m_ConfigurationDetail As String = String.Empty
    ''' <summary>
    ''' Result handed back to the caller; it stays empty on Cancel or if the form is closed without
    ''' a button.
    ''' </summary>
    Private Property m_ConfigurationSelection As String = String.Empty


    Sub LoadForm(ByRef TheConfigurationDetail As String, ByRef TheConfigurationSelection As String)
        ' Static keeps its value between calls, so a call that arrives while another is still
        ' running returns at once.
        Static Busy As Boolean
        If Busy Then Exit Sub
        Busy = True
        On Error GoTo EventErrHandler
        m_ConfigurationDetail = TheConfigurationDetail
        Busy = False
        Exit Sub
EventErrHandler:
        errMsg(Err, "LoadForm", MODULE_NAME, False, False)
    End Sub

    ''' <summary>
    ''' Copies the result out through the ByRef argument; call it after the form has closed.
    ''' </summary>
    Sub RetrieveFormOptions(ByRef ConfigurationSelection As String)
        'LoadForm and RetrieveFormOptions MUST be called from the calling procedure
        'if changes are made they will overwrite (or add) these entries
        ConfigurationSelection = m_ConfigurationSelection
    End Sub

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        ' GetIndex turns the clicked button into its index in the control array: 0 is OK and 1 is
        ' Cancel.
        Select Case cmdAction.GetIndex(CType(eventSender, System.Windows.Forms.Button))
            Case 0 ' OK
                Select Case m_ConfigurationDetail
                    Case "GUIDELINES"
                        ' The stored value is the combo text in upper case, so "NeoSensitab-DK" is
                        ' returned as "NEOSENSITAB-DK".
                        Select Case (UCase(cmbGuidelines.Text))
                            Case "EUCAST"
                                m_ConfigurationSelection = UCase(cmbGuidelines.Text)
                            Case Else
                                m_ConfigurationSelection = UCase(cmbGuidelines.Text)
                        End Select
                    Case "ANTIBIOTIC CODES"
                        ' These indexes must follow the order in which Load adds the items; for
                        ' example, index 2 ("DIN (Germany)") gives "DIN". With no selection (-1),
                        ' no case matches and the previous value is kept.
                        Select Case (cmbGuidelines.SelectedIndex)
                            Case 0
                                m_ConfigurationSelection = "CALNEVIO"
                            Case 1
                                m_ConfigurationSelection = "WHO"
                            Case 2
                                m_ConfigurationSelection = "DIN"
                            Case 3
                                m_ConfigurationSelection = "JSC"
                            Case 4
                                m_ConfigurationSelection = "USER"
                        End Select
                    Case "CEFOXITIN"
                        ' Follows the cefoxitin list order, so index 3 (Mueller-Hinton 30ug) gives
                        ' "MH30".
                        Select Case (cmbGuidelines.SelectedIndex)
                            Case 0
                                m_ConfigurationSelection = "NOT TESTED"
                            Case 1
                                m_ConfigurationSelection = "ISO10"
                            Case 2
                                m_ConfigurationSelection = "MH10"
                            Case 3
                                m_ConfigurationSelection = "MH30"
                        End Select
                End Select
            Case 1 'cancel
                m_ConfigurationSelection = String.Empty
        End Select
        ' The form closes after either button, so the caller can then collect the result.
        Me.Close()
    End Sub

    Private Sub frmGetConfigurationDetail_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Select Case m_ConfigurationDetail
            Case "GUIDELINES"
                lblQuestion.Text = ivDictTranslate("Select the antibiotic guidelines used by the laboratory.")
                LoadGuidelines(cmbGuidelines)
            Case "ANTIBIOTIC CODES"
                lblQuestion.Text = ivDictTranslate("Select the antibiotic codes to be used for display.")
                With cmbGuidelines
                    .Items.Add("CALNEVIO") : .Items.Add("WHO (" & ivCountryDictTranslate("World Health Organization") & ")") : .Items.Add("DIN (" & ivCountryDictTranslate("Germany") & ")") : .Items.Add("JSC (" & ivCountryDictTranslate("Japan") & ")") : .Items.Add(ivDictTranslate("User-defined"))
                    ' Preselects the entry that matches the current g_AntibioticCodes, so pressing
                    ' OK without a change keeps that setting.
                    Select Case g_AntibioticCodes
                        Case "CALNEVIO"
                            .SelectedIndex = 0
                        Case "WHO"
                            .SelectedIndex = 1
                        Case "DIN"
                            .SelectedIndex = 2
                        Case "JSC"
                            .SelectedIndex = 3
                        Case "USER"
                            .SelectedIndex = 4
                        ' An unknown current code falls back to CALNEVIO.
                        Case Else
                            .SelectedIndex = 0
                    End Select
                End With
            Case "CEFOXITIN"
                lblQuestion.Text = ivDictTranslate("Select the cefoxitin disk used for MRSA screening.")
                With cmbGuidelines
                    .Items.Add("Not tested")
                    .Items.Add("Isosensitest 10ug R<=17   S>=18")
                    .Items.Add("Mueller-Hinton 10ug R<=14   S>=15")
                    .Items.Add("Mueller-Hinton 30ug R<=19   S>=20")
                    ' Starts at "Not tested", so pressing OK without a change returns "NOT
                    ' TESTED".
                    .SelectedIndex = 0
                End With
        End Select
    End Sub

    Private Sub LoadGuidelines(ByRef TheCombo As System.Windows.Forms.ComboBox)
        With TheCombo
            .Items.Add("CLSI") : .Items.Add("EUCAST") : .Items.Add("SFM") : .Items.Add("SRGA") : .Items.Add(("DIN")) : .Items.Add(("CRG")) : .Items.Add(("AFA")) : .Items.Add(("MENSURA")) : .Items.Add(("BSAC")) : .Items.Add(("NeoSensitab-DK")) : .Items.Add(ivDictTranslate("Other"))
            ' The first entry, CLSI, is preselected, so pressing OK without a change returns
            ' "CLSI".
            .SelectedIndex = 0
        End With
    End Sub

End Class
End Namespace
