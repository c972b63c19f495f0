Imports CALNEVIO

' frmQuickAnalysisStandardOptions: the boxes choose the sections of the standard quick analysis report.
Public Class QuickAnalysisStandardOptionsTests

    <Fact>
    Public Sub Ok_StoresEachBoxInItsSection_TheSecondBoxBeingSectionC()
        Dim options As New QuickAnalysisStandardOptions()
        options.SectionC = True
        options.StartValidDate = New Date(2020, 1, 1)
        options.EndValidDate = New Date(2020, 12, 31)
        ' The form reads its starting boxes and dates from this shared global when shown, and OK
        ' leaves its result there; the assertions after the Using block read that result.
        Globals.s_quickAnalysisStandardOptions = options
        Using form As New frmQuickAnalysisStandardOptions()
            form.Show()
            ' Box 1 starts checked because SectionC is True. After OK, the assertions tie box 1 to
            ' SectionC and box 8 to SectionJ. SectionB was never checked, so it comes back False,
            ' and the end date, left as loaded, is kept unchanged.
            Assert.Equal(CheckState.Checked, form.chkIncludeSection(1).CheckState)
            form.chkIncludeSection(1).CheckState = CheckState.Unchecked
            form.chkIncludeSection(8).CheckState = CheckState.Checked
            form.cmdAction.PerformClick()
        End Using
        Assert.False(Globals.s_quickAnalysisStandardOptions.SectionC)
        Assert.False(Globals.s_quickAnalysisStandardOptions.SectionB)
        Assert.True(Globals.s_quickAnalysisStandardOptions.SectionJ)
        Assert.Equal(New Date(2020, 12, 31), Globals.s_quickAnalysisStandardOptions.EndValidDate)
    End Sub

    <Fact>
    Public Sub Ok_AnUnreadableDateIsReported_TheWindowStaysOpenAndNoSettingChanges()
        Dim options As New QuickAnalysisStandardOptions()
        options.SectionC = True
        options.StartValidDate = New Date(2020, 1, 1)
        options.EndValidDate = New Date(2020, 12, 31)
        Globals.s_quickAnalysisStandardOptions = options
        Using form As New frmQuickAnalysisStandardOptions()
            form.Show()
            form.chkIncludeSection(1).CheckState = CheckState.Unchecked
            form.txtStartDate.Text = "not a date"
            ' AnswerNextWindow runs the click and closes the next window that appears. A non-null
            ' result means OK showed a message for the bad date instead of closing. The still-True
            ' SectionC below shows that OK stored nothing, not even the unchecked box.
            Dim shown As Form = ModalWindows.AnswerNextWindow(Sub(f) f.Close(), Sub() form.cmdAction.PerformClick())
            Assert.NotNull(shown)
            Assert.True(form.Visible)
        End Using
        Assert.True(Globals.s_quickAnalysisStandardOptions.SectionC)
        Assert.Equal(New Date(2020, 1, 1), Globals.s_quickAnalysisStandardOptions.StartValidDate)
    End Sub
End Class
