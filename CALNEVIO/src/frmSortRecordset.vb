' Presents a sort dialog where the user picks up to three sort keys, each with ascending or
' descending order. LoadSort must run before the form is shown, because the Load handler fills the
' three field lists from the arrays it stores. The Sort button writes the choices into slots 1 to
' 3 of the stored sort arrays and closes the form. Cancel closes the form without writing
' anything. The caller then reads the result back through RetrieveFormOptions.
Option Strict Off
Option Explicit On

Imports CALNEVIO.Constants
Imports CALNEVIO.Record_Counts
Imports CALNEVIO.Subs_Funcs
Imports CALNEVIO.Dictionaries
Imports CALNEVIO.GenTimeDate
Imports CALNEVIO.GLOBALS
Imports CALNEVIO.ShowQualityOutput
Imports CALNEVIO.DataDictionary
Imports CALNEVIO.Arrays
Imports CALNEVIO.DataEntry
Imports CALNEVIO.AntibioticDefinitions
Imports CALNEVIO.Validation
Imports CALNEVIO.Options
Imports CALNEVIO.Translation
Imports TorroTec

Namespace CALNEVIO
Friend Class frmSortRecordset
    Inherits TorroTec.FormTemplate

    '=========================================================
    '=   Sort an existing CALNEVIO recordset
    '=========================================================

    Const MODULE_NAME As String = "frmSearchRecordset"
    Public g_PreviousSearch As String

    Private m_DataFieldNames As String()
    Private m_DataFieldDescriptions As String()
    Private m_SortFieldNames As String()
    Private m_SortFieldAscending As Boolean()

    Protected Overrides Sub ApplyTranslations()
        optDesc2.Text = TorroTec_Resources.Resources.Descending
        optAsc2.Text = TorroTec_Resources.Resources.Ascending
        optAsc1.Text = TorroTec_Resources.Resources.Ascending
        optDesc1.Text = TorroTec_Resources.Resources.Descending
        optDesc0.Text = TorroTec_Resources.Resources.Descending
        optAsc0.Text = TorroTec_Resources.Resources.Ascending
        cmdCancel.Text = TorroTec_Resources.Resources.Cancel1
        cmdSortButton.Text = TorroTec_Resources.Resources.Sort1
        Me.Text = TorroTec_Resources.Resources.Sort
    End Sub

    ''' <summary>
    ''' Copies the caller's arrays so that later edits by the form leave the caller's arrays
    ''' unchanged. The static flag makes a nested call return at once, and the error path still
    ''' clears it through BYE.
    ''' </summary>
    Public Sub LoadSort(ByRef TheDataFieldNames As String(), ByRef TheDataFieldDescriptions As String(), ByRef TheSortFieldNames As String(), ByRef TheSortFieldAscending As Boolean())
        Static m_ReentrancyFlag As Boolean
        Dim i As Integer

        If m_ReentrancyFlag = True Then Exit Sub
        m_ReentrancyFlag = True
        On Error GoTo ERROR_HANDLER

        m_DataFieldNames = TheDataFieldNames.ToArray
        m_DataFieldDescriptions = TheDataFieldDescriptions.ToArray
        m_SortFieldNames = TheSortFieldNames.ToArray

        ' Forces both sort arrays to exactly indexes 0 to 3. A caller array with six names is cut
        ' to its first four, and one with two names gains empty slots 2 and 3.
        ReDim Preserve m_SortFieldNames(3)
        ReDim Preserve m_SortFieldAscending(3) '  Initialize sort field arrays

        ' Each slot from 1 to 3 defaults to ascending, which covers any slot the caller's flags do
        ' not reach.
        For i = 1 To 3
            m_SortFieldAscending(i) = True
        Next i

        ' The caller's ascending flags are copied over the defaults, up to index 3, so the
        ' slots 1 to 3 that the Sort button writes always exist.
        For i = 0 To Math.Min(3, UBound(TheSortFieldAscending))
            m_SortFieldAscending(i) = TheSortFieldAscending(i)
        Next i

BYE:
        m_ReentrancyFlag = False
        Exit Sub

ERROR_HANDLER:
        ' Any failure is reported under the label "LoadSearch", and control then resumes at BYE to
        ' release the reentrancy flag.
        SystemErrorHandler(Err.Number, Err.Description, "LoadSearch", MODULE_NAME, False, False, False)
        Resume BYE

    End Sub

    ''' <summary>
    ''' Hands back fresh copies of the stored sort arrays, so the caller cannot alter the form's
    ''' state through them.
    ''' </summary>
    Public Sub RetrieveFormOptions(ByRef SortFieldNames As String(), ByRef SortFieldAscending As Boolean())

        SortFieldNames = m_SortFieldNames.ToArray
        SortFieldAscending = m_SortFieldAscending.ToArray

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ERROR_HANDLER
        '  Close form
        Me.Close()

        Exit Sub
ERROR_HANDLER:
        SystemErrorHandler(Err.Number, Err.Description, "cmdCancel_Click", MODULE_NAME, False, False, False)
    End Sub

    Private Sub frmSortRecordset_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim TheField As Integer

        ' A blank item at index 0 makes each list index line up with the field arrays. List item N
        ' shows description N, and the loop starts at 1 for that reason.
        cmbDataFieldList0.Items.Add("")
        cmbDataFieldList1.Items.Add("")
        cmbDataFieldList2.Items.Add("")

        For TheField = 1 To UBound(m_DataFieldNames)
            cmbDataFieldList0.Items.Add(DynamicTranslator.DataField(m_DataFieldDescriptions(TheField))) ' search fields
            cmbDataFieldList1.Items.Add(DynamicTranslator.DataField(m_DataFieldDescriptions(TheField))) ' search fields
            cmbDataFieldList2.Items.Add(DynamicTranslator.DataField(m_DataFieldDescriptions(TheField))) ' search fields
        Next TheField

        ' Every key starts as ascending, and the first list preselects the first real field.
        optAsc0.Checked = True
        optAsc1.Checked = True
        optAsc2.Checked = True
        If cmbDataFieldList0.Items.Count >= 1 Then cmbDataFieldList0.SelectedIndex = 1

    End Sub

    Private Sub frmSortRecordset_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    ''' <summary>
    ''' A list with no selection (index -1) leaves its slot as LoadSort set it. Otherwise the
    ''' selected index reads the name array directly, so picking the third field (index 3) stores
    ''' m_DataFieldNames(3). The list boxes fill slots 1 to 3 in order, and slot 0 is never written
    ''' here.
    ''' </summary>
    Private Sub cmdSortButton_Click(sender As Object, e As EventArgs) Handles cmdSortButton.Click
        If cmbDataFieldList0.SelectedIndex >= 0 Then
            m_SortFieldNames(1) = m_DataFieldNames(cmbDataFieldList0.SelectedIndex)
            m_SortFieldAscending(1) = optAsc0.Checked
        End If
        If cmbDataFieldList1.SelectedIndex >= 0 Then
            m_SortFieldNames(2) = m_DataFieldNames(cmbDataFieldList1.SelectedIndex)
            m_SortFieldAscending(2) = optAsc1.Checked
        End If
        If cmbDataFieldList2.SelectedIndex >= 0 Then
            m_SortFieldNames(3) = m_DataFieldNames(cmbDataFieldList2.SelectedIndex)
            m_SortFieldAscending(3) = optAsc2.Checked
        End If
        '  Close form
        Me.Close()

    End Sub
End Class
End Namespace
