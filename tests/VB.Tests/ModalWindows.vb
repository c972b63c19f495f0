' Answers the modal window a handler opens (a message box or a dialog): a timer on the test's thread, which
' runs inside the modal loop, finds the first open window that is not one of those open before and hands it to
' the answer, which closes it.
Friend Module ModalWindows
    Friend Function AnswerNextWindow(ByVal answer As Action(Of Form), ByVal action As Action) As Form
        Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim seen As Form = Nothing
        Using timer As New Timer()
            timer.Interval = 50
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If Not before.Contains(f) AndAlso f.Visible Then
                                               timer.Stop()
                                               seen = f
                                               answer(f)
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return seen
    End Function
End Module
