' Builds per-drug interpretive comments from the BacTrack lookup statistics, resets the selective
' drug panels, closes the form with an optional save prompt, loads the form while blocking
' re-entry, and lays out the field widgets frame by frame. LoadDataEntryForm keeps the caller's
' difference and sequence flags in fields and then hands off to LoadData. PlaceNormalTextBoxes
' first decides which fields of each frame are visible for the current sample origin. It then
' stacks the visible frames under one another and places the widgets in one or two columns. The
' FieldValues, FieldNames and CodeDescriptions arrays share one running index across all frames,
' and the layout ends by calling PlaceAbxTextBoxes and sizing picDataEntry.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Imports VB = Microsoft.VisualBasic

Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

    'Control codes for data entry
    'Temporary data entry drug information

    Private Sub GetBacTrackComments()
        ' Slot 0 of g_BactrackComment carries the organism-level comment, and slots 1 and up carry
        ' one comment per current drug; a drug that matches no rule keeps the default value from
        ' the ReDim.
        Dim DrugCount As Integer
        'Create interpretive comments based on Bactrack statistics
        ReDim g_BactrackComment(UBound(m_DataEntryDrugs))
        ' With no isolates of this organism in the lookup, only slot 0 is set and no drug is
        ' examined.
        If g_NumIsolatesByOrganismRIS_Lookup = 0 Then
            g_BactrackComment(0) = BactrackCommentType.OrganismNotFound
            Exit Sub
        End If
        For DrugCount = 1 To UBound(m_DataEntryCurrentDrugs)
            If m_QCStrainFound Then          'QC strain .  Check that result is in range.
                With m_DataEntryCurrentDrugs(DrugCount)
                    ' The QC range check runs only when both breakpoints and the result are
                    ' usable; otherwise the drug keeps its default comment. Example: low 0.5, high
                    ' 2 and result 4 gives QcOutOfRange.
                    If .LowQCBreakpoint >= 0 And m_DataEntryCurrentDrugs(DrugCount).HighQCBreakpoint > 0 And .TestResultValue > 0 Then         'If valid breakpoints were entered
                        If .TestResultValue < .LowQCBreakpoint Or .TestResultValue > .HighQCBreakpoint Then
                            g_BactrackComment(DrugCount) = BactrackCommentType.QcOutOfRange
                        Else
                            g_BactrackComment(DrugCount) = BactrackCommentType.Commentless
                        End If
                    End If
                End With
            Else                        'Not QC postion.
                ' A drug with a typed result but no tested isolates in the statistics is flagged
                ' as added by the user, and no susceptibility rule is applied to it.
                If g_NumTestedByDrug_Lookup(DrugCount) = 0 And RTrim(m_DataEntryCurrentDrugs(DrugCount).TestResultString) <> vbNullString Then
                    g_BactrackComment(DrugCount) = BactrackCommentType.CustomDrugAdded
                Else
                    Select Case m_DataEntryCurrentDrugs(DrugCount).TestInterpretationRaw
                        Case "R", "I", "NS", "R?"
                            ' A resistant-type reading is unusual when at least 90% of isolates
                            ' are susceptible. For example, R at 95% gives ECO, while R at 85%
                            ' leaves the comment unset.
                            If g_BacTrackPerctSusceptible_Lookup(DrugCount) >= 90 Then g_BactrackComment(DrugCount) = BactrackCommentType.ECO
                        Case "S", "S?"
                            ' The mirror rule: a susceptible reading is unusual when no more than
                            ' 10% of isolates are susceptible.
                            If g_BacTrackPerctSusceptible_Lookup(DrugCount) <= 10 Then g_BactrackComment(DrugCount) = BactrackCommentType.AEC
                    End Select
                End If
            End If
        Next DrugCount
    End Sub
    ''' <summary>
    ''' Restores the working copy of the selective panels from the saved master array and turns the
    ''' F9 state off.
    ''' </summary>
    Private Sub ResetDrugPanelsSelective()
        'Reset drug panels to reset everything (after F9)
        Array.Copy(m_DataEntryDrugPanelsSelective, m_DataEntryDrugPanelsSelectiveCurrent, m_DataEntryDrugPanelsSelective.Length)
        m_F9KeyOn = False
    End Sub
    Private Sub ExitDataEntry()
        'Exits the dataentry form whether or not the record has been saved.
        Try
            ' The user is asked only when something changed; an unmodified record closes directly.
            If DataIsModified Then
                Select Case MsgBox(modMiscellaneous.ivDictTranslate("Do you want to save this isolate?"), _
                                    MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Yes
                        ' A failed save warns the user and keeps the form open, so the entered
                        ' data are not lost.
                        If Not SaveData(DataEntryInitMode.ClearAll) Then
                            warningMsg(ivDictTranslate("The data were not saved."))
                            Exit Sub
                        End If          'If save was successful, hide form.
                    ' No means the changes are discarded and control falls through to Close.
                    Case MsgBoxResult.No

                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
            End If
            Me.Close()
        Catch ex As Exception
            ' Any error is shown with its source, and the cursor is restored in case a busy cursor
            ' was set.
            MessageBox.Show(ex.Message.ToString + Environment.NewLine + "Source:  " + ex.Source.ToString)
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub
    Private Sub LoadDataEntryForm(ByRef BacTrackFileOutOfDate As Boolean, _
                                  ByRef GiveBacTrackOutOfDateMessage As Boolean, _
                                  ByRef DifferencesFound As Boolean, _
                                  ByRef SameSequence As Boolean)
        ' Static, so the flag persists between calls; it stops a second load from starting while
        ' one is in progress.
        Static AlreadyLoading As Boolean
        Dim Success As Boolean


        If AlreadyLoading Then Exit Sub
        AlreadyLoading = True
        g_CalnevioSection = "DATA ENTRY"

        ' Errors jump to the handler, which resumes at exitHere so the re-entry flag is always
        ' cleared.
        On Error GoTo loadDataEntryFormError
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height
        ' Stored in fields so that later code can read these values after the load returns.
        m_DifferencesFound = DifferencesFound
        m_SameSequence = SameSequence
        Call LoadData(Success, BacTrackFileOutOfDate, GiveBacTrackOutOfDateMessage)
exitHere:
        AlreadyLoading = False
        Exit Sub

loadDataEntryFormError:
        errMsg(Err(), "LoadDataEntryForm", MODULE_NAME, False, False)
        Resume exitHere
    End Sub
    Private Sub PlaceNormalTextBoxes()
        Dim thisextbox As Integer, nexttop As Integer
        Dim nRows, nColsInColumn As Integer
        Dim extboxcnt As Integer
        Dim wbox() As Boolean
        Dim prevFrame As Integer
        Dim i, j As Integer

        On Error GoTo PlaceNormalTextBoxesErr
        ' -1 means no frame has been made visible yet, so there is no frame to stack under.
        prevFrame = -1

        ' Frames run from 0 to FrameCount inclusive, and wbox is indexed from 1 to match the field
        ' numbers of each frame.
        For i = 0 To FrameCount
            ReDim wbox(TextBoxesPerFrame(i))
            extboxcnt = 0
            For j = 1 To TextBoxesPerFrame(i)
                ' In glass mode the last box of frame 2 is the origin field, which is always shown
                ' whatever the sample origin.
                If Laboratory.GlassMode AndAlso i = 2 AndAlso j = TextBoxesPerFrame(i) Then
                    wbox(j) = True
                Else
                    thisextbox = m_FrameFieldNumbers(i, j)
                    'Determine if field should be displayed, depending on sample origin
                    Select Case m_DataEntryOrigin
                        Case "h"
                            wbox(j) = DataEntryFields(thisextbox).Human
                        Case "a"
                            wbox(j) = DataEntryFields(thisextbox).Animal
                        Case "f"
                            wbox(j) = DataEntryFields(thisextbox).Food
                        Case Else
                            ' An empty origin shows every field; any unknown origin code falls
                            ' back to the human visibility flags.
                            If m_DataEntryOrigin = vbNullString Then
                                wbox(j) = True
                            Else
                                wbox(j) = DataEntryFields(thisextbox).Human
                            End If
                    End Select
                End If
                If wbox(j) Then extboxcnt = extboxcnt + 1
            Next j
            'If there is not at least one visible entry widget , make frame invisible
            If extboxcnt = 0 Then
                Frames(i).Visible = False
            Else
                Frames(i).Visible = True
                'Calculate the number of columns needed, assuming that 2 columns
                ' only are allowed in frames 1-4.  Only a sinlge column otherwise.
                If extboxcnt > 1 And i <= 3 Then nColsInColumn = 2 Else nColsInColumn = 1
                ' Rows needed for the visible boxes. Example: 5 boxes in 2 columns gives (5-1)\2+1
                ' = 3 rows.
                nRows = (extboxcnt - 1) \ nColsInColumn + 1
                With Frames(i)
                    If i > 0 Then
                        If prevFrame >= 0 Then
                            ' A frame is placed below the last visible frame, with a gap equal to
                            ' the top offset of cmdOriginType; frame 0 keeps its designed
                            ' position.
                            .Top = cmdOriginType.Top + Frames(prevFrame).Top + Frames(prevFrame).Height
                        Else
                            .Top = cmdOriginType.Top + Frames(0).Top
                        End If
                    End If
                    ' The frame height is one top margin above and one below, plus one field
                    ' height for each row.
                    .Height = FieldValues(0).Top * 2 + FieldValues(0).Height * nRows
                End With
                prevFrame = i
            End If
            ' The counter is reused in the second pass to number only the visible boxes.
            extboxcnt = 0
            For j = 1 To TextBoxesPerFrame(i)
                ' nexttop keeps running across all frames, so index nexttop-1 selects the widget
                ' that belongs to this field in the shared arrays.
                nexttop += 1
                thisextbox = m_FrameFieldNumbers(i, j)
                If Not wbox(j) Then
                    'Uncessary box . No room left, make invisible
                    FieldValues(nexttop - 1).Visible = False
                    FieldNames(nexttop - 1).Visible = False
                    CodeDescriptions(nexttop - 1).Visible = False
                Else
                    extboxcnt = extboxcnt + 1
                    ' Boxes fill down a column first. With 3 rows, the 4th visible box goes to
                    ' column 1, row 0.
                    Dim ColumnNumber As Integer = (extboxcnt - 1) \ nRows

                    If Laboratory.GlassMode AndAlso j = TextBoxesPerFrame(i) AndAlso i = 2 Then
                        ' Exceptional Case: the placement of Origin filed control in Glass Mode.
                        Dim glassOriginField As TextBox = CType(Frames(2).Controls.Find(GlassOriginFieldControlName, False).First(), TextBox)

                        With glassOriginField
                            .Width = FieldValues(0).Width
                            .Top = FieldValues(0).Top + FieldValues(0).Height * ((extboxcnt - 1) Mod nRows)
                            ' Each column takes half of frame 0's width; the value starts at 30%
                            ' and the label at 2% of that half.
                            .Left = Frames(0).Width * (0.5 * ColumnNumber + 0.3)

                        End With

                        Dim glassOriginLable As Label = CType(Frames(2).Controls.Find(GlassOriginLabelControlName, False).First(), Label)
                        With glassOriginLable
                            .Top = glassOriginField.Top
                            .Left = Frames(0).Width * (0.5 * ColumnNumber + 0.02)
                        End With
                        ' The glass origin control is not part of FieldValues, so nexttop is
                        ' stepped back and that slot is left for the next field.
                        nexttop = nexttop - 1
                    Else
                        With FieldValues(nexttop - 1)
                            .Top = FieldValues(0).Top + FieldValues(0).Height * ((extboxcnt - 1) Mod nRows)
                            .Left = Frames(0).Width * (0.5 * ColumnNumber + 0.3)
                            ' The width is that of the letter w repeated the database length (at
                            ' least 2), and it is capped at 90.
                            Dim charCount As Integer = modMiscellaneous.TextWidth(New String("w", Math.Max(2, DataEntryFields(thisextbox).dbLength)), DefaultFont)
                            charCount = Math.Min(charCount, 90)
                            .Width = charCount

                            ' Change Text Box length based on database field length.
                            Select Case DataEntryFields(thisextbox).dbType
                                Case FieldTypes.Text, FieldTypes.Antibiotic
                                    ' Text and antibiotic fields cannot take more characters than
                                    ' the database column allows; dates are limited to 20.
                                    FieldValues(nexttop - 1).MaxLength = DataEntryFields(thisextbox).dbLength
                                Case FieldTypes.Date_
                                    FieldValues(nexttop - 1).MaxLength = 20
                            End Select
                            .Visible = True

                        End With
                        With FieldNames(nexttop - 1)
                            .Top = FieldValues(nexttop - 1).Top
                            .Left = Frames(0).Width * (0.5 * ColumnNumber + 0.02)
                            ' Antibiotic fields show the raw database name instead of a translated
                            ' description.
                            If IsAntibioticField(DataEntryFields(thisextbox).dbName) Then
                                .Text = DataEntryFields(thisextbox).dbName
                            ElseIf Laboratory.GlassMode Then
                                ' Glass Translation
                                Select Case DataEntryFields(thisextbox).dbName.ToUpper()
                                    Case "ORIGIN"
                                        .Text = modMiscellaneous.ivFieldDictTranslate("Sample origin")
                                    Case "ORGANISM"
                                        .Text = modMiscellaneous.ivFieldDictTranslate("Pathogen")
                                    Case "SEX"
                                        .Text = modMiscellaneous.ivFieldDictTranslate("Gender")
                                    Case "PATIENT_ID"
                                        .Text = modMiscellaneous.ivFieldDictTranslate("Unique patient ID")
                                    Case "WARD"
                                        .Text = modMiscellaneous.ivFieldDictTranslate("Location")
                                    Case "ORG_TYPE"
                                        .Text = modMiscellaneous.ivFieldDictTranslate("Pathogen type")
                                    Case Else
                                        .Text = modMiscellaneous.ivFieldDictTranslate(DataEntryFields(thisextbox).Description)
                                End Select
                            Else
                                .Text = modMiscellaneous.ivFieldDictTranslate(DataEntryFields(thisextbox).Description)
                            End If
                            .Visible = True
                        End With
                        ' Only single-column frames have room for the code description, which
                        ' stretches to 2 units short of the frame's right edge.
                        If nColsInColumn = 1 Then
                            'Place code description next to value
                            With CodeDescriptions(nexttop - 1)
                                .Top = FieldValues(nexttop - 1).Top
                                .Left = FieldValues(nexttop - 1).Right + modMiscellaneous.TextWidth(New String("W", 1), DefaultFont)
                                .Width = Frames(0).Width - .Left - 2
                                .Visible = True
                            End With
                        Else
                            CodeDescriptions(nexttop - 1).Visible = False
                        End If
                    End If
                End If
            Next j
            'make width of field value larger if it is the last value widget
            If i = FrameCount Then
                ' The last widget of the final frame is widened to 65% of its parent and moved to
                ' just right of its label.
                FieldValues(nexttop - 1).Width = FieldValues(nexttop - 1).Parent.Width * 0.65
                FieldValues(nexttop - 1).Left = FieldNames(nexttop - 1).Right + 2
            End If
        Next i
        ' The panel number is reset before the antibiotic boxes are placed, so the first panel is
        ' the one shown.
        m_CurrentPanelNumber = 0
        PlaceAbxTextBoxes(True)
        ' The picture box grows to the bottom of the last frame, plus twice the standard top
        ' margin.
        picDataEntry.Height = Frames(FrameCount).Top + Frames(FrameCount).Height + cmdOriginType.Top * 2
        Exit Sub
PlaceNormalTextBoxesErr:
        ' Errors are reported without stopping the program, and the layout is left as far as it
        ' got.
        errMsg(Err(), "PlaceNormalTextBoxes", MODULE_NAME, False, False)
        Exit Sub
    End Sub


End Class
End Namespace
