' Implements a dialog for date criteria: which of two date fields to use, and one of three
' criteria options, where option 1 uses an explicit start and end date and option 2 uses a number
' of days before today. A caller stores the starting values with LoadForm, shows the form, and
' reads the results back with RetrieveFormOptions. The Load handler copies the stored fields into
' the controls, and OK copies the controls back into the same fields. The CheckedChanged handler
' keeps only the inputs for the chosen option enabled.
Option Strict Off
Option Explicit On
Imports System.DateTime

Namespace CALNEVIO
Friend Class frmQuickAnalysisDateCriteria
	Inherits System.Windows.Forms.Form
	
	Const MODULE_NAME As String = "frmQuickAnalysisDateCriteria"
	
	''' <summary>
	''' Set True only by Cancel and False only by a successful OK; RetrieveFormOptions copies values
	''' out only while it is False.
	''' </summary>
	Dim m_Cancel As Boolean
	Dim m_DateFieldOption As Integer
	''' <summary>
	''' Holds 0, 1 or 2 as the index into optDateCriteria; 1 enables the start and end boxes, and 2
	''' enables the days box.
	''' </summary>
	Dim m_DateCriteriaOption As Integer
    Dim m_RangeStartDate As Date
    Dim m_RangeEndDate As Date
    Dim m_DaysPriorToToday As Integer


    ''' <summary>
    ''' A conversion failure here, such as unparsable date text or a non-numeric days value, jumps
    ''' to errhand, which reports it and skips Close, so the form stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error GoTo errhand

        If optDateField(0).Checked Then
            m_DateFieldOption = 0
        Else
            m_DateFieldOption = 1
        End If

        ' Any state other than button 0 or 1 being checked counts as option 2.
        If optDateCriteria(0).Checked Then
            m_DateCriteriaOption = 0
        Else
            If optDateCriteria(1).Checked Then
                m_DateCriteriaOption = 1
            Else
                m_DateCriteriaOption = 2
            End If
        End If

        ' A blank box becomes an extreme bound (year 100 for the start, year 9999 for the end), so
        ' that side of the range takes in the widest dates.
        If String.IsNullOrWhiteSpace(txtStartDateCriterion.Text) Then
            m_RangeStartDate = #1/1/0100#
        Else
            m_RangeStartDate = CDate(txtStartDateCriterion.Text)
        End If

        If String.IsNullOrWhiteSpace(txtEndDateCriterion.Text) Then
            m_RangeEndDate = #12/31/9999#
        Else
            m_RangeEndDate = CDate(txtEndDateCriterion.Text)
        End If

        ' The days box is read even when it is disabled, so it must still hold a number; CShort
        ' also rejects values beyond the Int16 range, such as 40000.
        m_DaysPriorToToday = CShort(txtDaysPriorToToday.Text)

        m_Cancel = False
        Me.Close()

        Exit Sub
errhand:
        Call errMsg(Err, "cmdOK", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo errhand

        m_Cancel = True
        Me.Close()

        Exit Sub
errhand:
        Call errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)

    End Sub

    ''' <summary>
    ''' Only stores the arguments; the controls are filled later by the Load handler, so call this
    ''' before showing the form. The Static flag makes a nested call return at once; NormalExit
    ''' clears it, and on error the code reaches NormalExit through Resume.
    ''' </summary>
    Public Sub LoadForm(ByRef TheDateCriteriaOption As Integer, ByRef TheDateFieldOption As Integer, ByRef TheStartDateRange As Date, _
                        ByRef TheEndDateRange As Date, ByRef TheDaysPriorToToday As Integer)
        Static EnteredAlready As Boolean

        If EnteredAlready Then
            Exit Sub
        End If

        EnteredAlready = True
        On Error GoTo errhand

        m_DateFieldOption = TheDateFieldOption
        m_DateCriteriaOption = TheDateCriteriaOption
        m_RangeStartDate = TheStartDateRange
        m_RangeEndDate = TheEndDateRange
        m_DaysPriorToToday = TheDaysPriorToToday

        My.Forms.frmCriteriaDefinition = Nothing

NormalExit:
        EnteredAlready = False

        Exit Sub
errhand:
        Call errMsg(Err, "LoadForm", MODULE_NAME, False, False)
        Resume NormalExit
    End Sub


    Private Sub frmQuickAnalysisDateCriteria_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Dates are shown as day, abbreviated month name and four-digit year.
        txtStartDateCriterion.Text = m_RangeStartDate.ToString("d-MMM-yyyy")
        txtEndDateCriterion.Text = m_RangeEndDate.ToString("d-MMM-yyyy")
        txtDaysPriorToToday.Text = m_DaysPriorToToday

        lblEndDate.Text = DateTime.Now.ToString("d-MMM-yyyy")
        ' Previews the window: with m_DaysPriorToToday = 7, lblStartDate shows the date seven days
        ' before today and lblEndDate shows today.
        lblStartDate.Text = DateTime.Now.AddDays(-1 * m_DaysPriorToToday).ToString("d-MMM-yyyy")

        ' Checking the stored buttons raises optDateCriteria_CheckedChanged, which sets the
        ' initial enabled state of the inputs.
        optDateCriteria(m_DateCriteriaOption).Checked = True
        optDateField(m_DateFieldOption).Checked = True

        Exit Sub
ErrorHandler:
        Call errMsg(Err, "Form_Load", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    Private Sub optDateCriteria_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDateCriteria.CheckedChanged

        ' The event fires for the button being unchecked as well, so only the newly checked button
        ' acts.
        If eventSender.Checked Then
            Dim Index As Integer = optDateCriteria.GetIndex(eventSender)

            With txtStartDateCriterion
                .Enabled = (Index = 1)
                If .Enabled Then
                    .BackColor = System.Drawing.Color.White
                Else
                    ' Disabled boxes take the parent's background so they look inactive.
                    .BackColor = .Parent.BackColor
                End If
            End With

            With txtEndDateCriterion
                .Enabled = (Index = 1)
                If .Enabled Then
                    .BackColor = System.Drawing.Color.White
                Else
                    .BackColor = .Parent.BackColor
                End If
            End With

            With txtDaysPriorToToday
                .Enabled = (Index = 2)
                If .Enabled Then
                    .BackColor = System.Drawing.Color.White
                Else
                    .BackColor = .Parent.BackColor
                End If

                lblStartDate.Enabled = .Enabled
                lblEndDate.Enabled = .Enabled
            End With

            ' The date-field choice is disabled only for criteria option 0.
            optDateField(0).Enabled = Index <> 0
            optDateField(1).Enabled = Index <> 0
        End If

    End Sub

    Private Sub txtDaysPriorToToday_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDaysPriorToToday.Enter

        Call HighLightTextBox(txtDaysPriorToToday)

    End Sub


    Private Sub txtDaysPriorToToday_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDaysPriorToToday.Leave


        On Error GoTo errhand

        ' Val reads leading numeric text and gives 0 for text that is not numeric, so "12abc"
        ' becomes 12 and "abc" becomes 0; writing the value back shows the cleaned number.
        m_DaysPriorToToday = Val(txtDaysPriorToToday.Text)
        txtDaysPriorToToday.Text = m_DaysPriorToToday

        lblEndDate.Text = DateTime.Now.ToString("d-MMM-yyyy")
        lblStartDate.Text = DateTime.Now.AddDays(-1 * m_DaysPriorToToday).ToString("d-MMM-yyyy")

        Exit Sub
errhand:
        errMsg(Err, "txtDaysPriorToToday", MODULE_NAME, False, False)

    End Sub

    Private Sub txtEndDateCriterion_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEndDateCriterion.Enter

        Call HighLightTextBox(txtEndDateCriterion)

    End Sub


    Private Sub txtEndDateCriterion_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtEndDateCriterion.KeyPress

        ' KeyAscii carries the key through the handler; setting it to 0 marks the key to be
        ' swallowed at normalexit.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo errhand

        ' Enter reformats a parsable date in place and moves the caret to the end. Unparsable text
        ' is left unchanged, but Enter is still swallowed.
        If KeyAscii = System.Windows.Forms.Keys.Return Then

            Dim txtTemp As System.Windows.Forms.TextBox
            KeyAscii = 0

            txtTemp = txtEndDateCriterion
            With txtTemp
                If IsDate(.Text) Then
                    .Text = CDate(.Text).ToString("d-MMM-yyyy")
                    .SelectionStart = Len(.Text)
                End If
            End With

        End If

        GoTo normalexit

errhand:
        errMsg(Err, "txtEndDateCriterion_KeyPress", MODULE_NAME, False, False)
normalexit:

        ' The possibly altered KeyAscii is written back, and Handled stops the Enter key from
        ' reaching the text box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtEndDateCriterion_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEndDateCriterion.Leave
        Call CheckDateText(txtEndDateCriterion)
    End Sub

    Private Sub txtStartDateCriterion_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartDateCriterion.Enter

        Call HighLightTextBox(txtStartDateCriterion)

    End Sub


    ''' <summary>
    ''' Works the same way as the end-date KeyPress handler, for the start box.
    ''' </summary>
    Private Sub txtStartDateCriterion_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStartDateCriterion.KeyPress

        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo errhand

        If KeyAscii = System.Windows.Forms.Keys.Return Then

            Dim txtTemp As System.Windows.Forms.TextBox
            KeyAscii = 0

            txtTemp = txtStartDateCriterion
            With txtTemp
                If IsDate(.Text) Then
                    .Text = CDate(.Text).ToString("d-MMM-yyyy")
                    .SelectionStart = Len(.Text)
                End If
            End With

        End If

        GoTo normalexit

errhand:
        errMsg(Err, "txtStartDateCriterion_KeyPress", MODULE_NAME, False, False)
normalexit:
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtStartDateCriterion_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartDateCriterion.Leave
        Call CheckDateText(txtStartDateCriterion)
    End Sub

    ''' <summary>
    ''' The argument order differs from LoadForm: here the date-field option comes first, while
    ''' LoadForm takes the criteria option first.
    ''' </summary>
    Public Sub RetrieveFormOptions(ByRef DateFieldOption As Integer, ByRef DateCriteriaOption As Integer, ByRef StartDateRange As Date, _
                        ByRef EndDateRange As Date, ByRef DaysPriorToToday As Integer)


        ' After Cancel the ByRef arguments keep whatever values the caller passed in.
        If Not m_Cancel Then
            DateFieldOption = m_DateFieldOption
            DateCriteriaOption = m_DateCriteriaOption
            StartDateRange = m_RangeStartDate
            EndDateRange = m_RangeEndDate
            DaysPriorToToday = m_DaysPriorToToday
        End If

    End Sub

End Class
End Namespace
