' Lets the user list, edit, add and delete antibiotic profiles, which are held in shared 1-based
' global arrays of names, primary and total drug counts and drug indices. The load handler sizes
' the window and shows a read-only grid built by GenerateProfilesTable. The grid's selection
' handler records the chosen row, and the cmdAction buttons act on it. After every button action
' the grid is rebuilt from the arrays. Grid rows line up with profile slots because Add fills the
' first empty slot and DeleteProfile shifts the remaining profiles down, so the used names stay
' contiguous from slot 1.
Option Strict Off
Option Explicit On
Namespace CALNEVIO
Friend Class frmAbxProfiles
    Inherits System.Windows.Forms.Form
    Private Const MODULE_NAME As String = "frmAbxProfiles"
    'added to handle double click events on lists
    Dim SelectedProfileIndex As Integer = 0
    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
        Dim i As Integer
        'UPGRADE_WARNING: Dim has a new behavior. Click for more: 'ms-help://MS.VSCC.10/commoner/redir/redirect.htm?keyword="092D8DC7-4B0E-475D-B378-29F804DB0B48"'
        Static pressed As Boolean
        If pressed Then Exit Sub
        pressed = True
        On Error GoTo errHandler
        ProfilesDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' Turns the grid row into a profile slot, since slot 0 of the profile arrays is never
        ' shown. For example, row 0 becomes profile 1.
        SelectedProfileIndex += 1
        Select Case Index
            Case 0  'Edit
                If SelectedProfileIndex > 0 Then

                    g_CurrentProfileNumber = SelectedProfileIndex

                    ' The dialog gets a clone of the drug table, so a cancelled edit leaves the
                    ' globals unchanged. The last argument is the secondary drug count, total
                    ' minus primary.
                    Using profile As New EditAntibioticProfile(g_ProfileNames(g_CurrentProfileNumber), g_LabDrugs.ToArray, _
                                    g_CurrentProfileNumber, g_ProfileDrugs.Clone, g_NumProfileDrugsPrimary(g_CurrentProfileNumber), _
                                    g_NumProfileDrugsTotal(g_CurrentProfileNumber) - g_NumProfileDrugsPrimary(g_CurrentProfileNumber))

                        If FormHelper.ShowModalChild(Me, profile) = System.Windows.Forms.DialogResult.OK Then
                            ' Only on OK are the edited drugs and counts copied back into the
                            ' shared arrays for this profile.
                            profile.RetrieveFormOptions(g_ProfileDrugs, g_NumProfileDrugsPrimary(g_CurrentProfileNumber), _
                                                        g_NumProfileDrugsTotal(g_CurrentProfileNumber))
                        End If
                    End Using
                End If

            Case 1  'Add
                Dim NewName As String

                ' Searches from slot 1 for the first unused name. A result of -1 means every slot
                ' is taken.
                i = Array.IndexOf(g_ProfileNames, String.Empty, 1)
                If i = -1 Then
                    MsgBox(ivDictTranslate("You have exceeded the maximum number of profiles."))
                    GoTo [continue]
                End If

                NewName = InputBox(ivDictTranslate("What is the name of the new profile?"))

                If String.IsNullOrWhiteSpace(NewName) Then
                    MessageBox.Show(ivDictTranslate("You must enter a new name for the profile."))
                    GoTo [continue]
                End If

                Dim bSame As Boolean = False
                For x As Integer = 1 To UBound(g_ProfileNames)
                    ' Treats names that differ only in case as duplicates, comparing both with
                    ' SmartLowerCase and with a text StrComp.
                    If (modDatabaseTools.SmartLowerCase(g_ProfileNames(x)) = modDatabaseTools.SmartLowerCase(NewName)) Or _
                        StrComp(g_ProfileNames(x), NewName, CompareMethod.Text) = 0 Then

                        MsgBox(ivDictTranslate("This profile has already been defined."))
                        bSame = True
                        Exit For
                    End If
                Next x

                If Not bSame Then
                    g_ProfileNames(i) = NewName
                    g_NumProfileDrugsPrimary(i) = 0
                    g_NumProfileDrugsTotal(i) = 0
                    ' Points the selection one past the last existing row, which is where the new
                    ' profile appears once the grid is rebuilt.
                    SelectedProfileIndex = ProfilesDataGrid.Rows.Count + 1
                End If

            Case 2  'Delete
                If MessageBox.Show(ivDictTranslate("Do you want to delete this profile?"), String.Empty, MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                    DeleteProfile(SelectedProfileIndex)
                    ' After the later profiles shift down, this moves the current profile back by
                    ' one.
                    SelectedProfileIndex -= 1
                    g_CurrentProfileNumber = SelectedProfileIndex
                End If
            Case 3  'OK
                Me.Close()

        End Select

' Every path ends here, including OK after Close. The table is regenerated so the grid shows the
' arrays as they now stand.
[continue]:
        pressed = False
        ProfilesDataGrid.DataSource = GenerateProfilesTable()
        Exit Sub
errHandler:
        errMsg(Err, "cmdEditProfile_Click", MODULE_NAME, False, False)
        ' Any error is reported and then control resumes at [continue], so the click guard is
        ' still reset.
        Resume [continue]
        Resume

    End Sub
    Private Sub frmAbxProfiles_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.WindowState = FormWindowState.Normal

        'change size of window for 1366x768 screens
        Me.Width = Screen.PrimaryScreen.Bounds.Width * 0.55
        Me.Height = Screen.PrimaryScreen.Bounds.Height * 0.55

        Me.Left = Screen.PrimaryScreen.Bounds.Width / 4 - 20

        Me.Frame1.Width = Me.Width - 30
        Me.Frame1.Height = Me.Height - 130

        'hide controls for prior GUI
        Label1.Visible = False
        Label3.Visible = False
        Me.Label2.Width = Me.Frame1.Width
        Label2.Height = 20
        Me.Frame1.Top = Label2.Bottom + 3

        'hide old controls
        picProfileAntibiotics.Visible = False

        ' Delete stays off until a row beyond the first twenty is selected.
        cmdAction(2).Enabled = False

        lstProfileList.Visible = False

        'added to replace lstProfileList
        With ProfilesDataGrid
            .DataSource = GenerateProfilesTable()
            .Left = Me.Frame1.Left
            .Top = Me.Frame1.Top - 18 'nearly covers label2
            .Width = Me.Frame1.Width - 15
            .Height = Me.Frame1.Height - 25
            ' The two columns take 20% and 72% of the grid width, leaving room for the row header.
            .Columns(0).Width = .Width * 0.2
            .Columns(1).Width = .Width * 0.72
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ReadOnly = True
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .Visible = True
            If .Rows.Count > 0 Then
                .Rows(0).Cells(0).Selected = True
            End If
        End With

    End Sub

    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesDataGrid.DoubleClick
        ' A double-click on a row acts like pressing Edit.
        cmdAction_Click(cmdAction(0), New System.EventArgs)
    End Sub
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesDataGrid.SelectionChanged
        If ProfilesDataGrid.SelectedRows.Count > 0 Then
            SelectedProfileIndex = ProfilesDataGrid.SelectedRows(0).Index
            ' Only rows 20 and above (profile 21 onward) can be deleted. For example, selecting
            ' row 19 keeps Delete disabled.
            cmdAction(2).Enabled = SelectedProfileIndex > 19
        End If
    End Sub
    Private Function GenerateProfilesTable() As DataTable
        Dim table As New DataTable
        With table.Columns
            .Add(ivDictTranslate("Organism groups"), GetType(String))
            .Add(ivDictTranslate("Antibiotics"), GetType(String))
        End With
        ' Profiles with empty names are skipped, so each row is one used slot in order.
        For p As Integer = 1 To UBound(g_ProfileNames)
            If Not String.IsNullOrEmpty(g_ProfileNames(p)) Then
                Dim r As DataRow = table.NewRow
                Dim sb As New System.Text.StringBuilder
                r(0) = ivOrganismDictTranslate(g_ProfileNames(p))
                ' Primary drugs are each followed by two spaces, and any secondary drugs go in
                ' parentheses. For example, primary A, B and secondary C give "A  B  (C)".
                For d As Integer = 1 To g_NumProfileDrugsPrimary(p)
                    sb.Append(g_LabDrugs(g_ProfileDrugs(p, d)).DrugCodeDisplay & "  ")
                Next d
                If g_NumProfileDrugsTotal(p) > g_NumProfileDrugsPrimary(p) Then
                    sb.Append("(")
                    For d As Integer = g_NumProfileDrugsPrimary(p) + 1 To g_NumProfileDrugsTotal(p)
                        sb.Append(g_LabDrugs(g_ProfileDrugs(p, d)).DrugCodeDisplay)
                        If d <> g_NumProfileDrugsTotal(p) Then sb.Append("  ")
                    Next d
                    sb.Append(")")
                End If
                r(1) = sb.ToString
                table.Rows.Add(r)
            End If
        Next p
        Return table
    End Function
    Private Sub lstProfileList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstProfileList.SelectedIndexChanged
    End Sub
    Private Sub lstProfileList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstProfileList.DoubleClick
    End Sub
    Private Sub DeleteProfile(ByVal profileIndex As Integer)
        ' Copies every later profile, including all its drug columns from index 0, down one slot
        ' over the deleted one.
        For i As Integer = profileIndex To g_ProfileNames.Count - 2
            g_ProfileNames(i) = g_ProfileNames(i + 1)
            g_NumProfileDrugsPrimary(i) = g_NumProfileDrugsPrimary(i + 1)
            g_NumProfileDrugsTotal(i) = g_NumProfileDrugsTotal(i + 1)
            For d As Integer = 0 To UBound(g_ProfileDrugs, 2)
                g_ProfileDrugs(i, d) = g_ProfileDrugs(i + 1, d)
            Next d
        Next i
        ' Clears the last slot, which is now a duplicate after the shift, freeing it for Add.
        g_ProfileNames(g_ProfileNames.Count - 1) = String.Empty
        g_NumProfileDrugsPrimary(g_ProfileNames.Count - 1) = 0
        g_NumProfileDrugsTotal(g_ProfileNames.Count - 1) = 0

    End Sub
End Class
End Namespace
