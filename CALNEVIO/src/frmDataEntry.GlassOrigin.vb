Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

#Region "GLASS tooltips"

    ''' <summary>
    ''' Recomputes and overwrites the origin field on every call.
    ''' </summary>
    Private Sub CalculateGlassInfectionOrigin(ByVal s As Object, ByVal e As EventArgs)
        Dim specimenDateTextBox As TextBox = FieldValues(m_TextBoxFieldNumber.SpecimenDate)
        Dim admissionDateTextBox As TextBox = FieldValues(m_TextBoxFieldNumber.DateOfAdmission)
        Dim locationTextBox As TextBox = FieldValues(m_TextBoxFieldNumber.LocationType)
        ' Stays unknown for a blank location, a specimen before admission or an unparseable date.
        Dim origin As String = GLASS.Library.StratifierCodes.UNKNOWN

        ' Look up the location type
        Dim locationType As String = locationTextBox.Text.ToLowerInvariant()


        ' Populate origin
        Select Case locationType
            Case Nothing, ""
            ' Codes are matched after lowercasing, so "ICU" and "icu" both reach the date check.
            Case "in", "inx", "icu", "int", "i"
                ' Compare specimen date with date of admission
                Dim specimenDate As Date = Nothing
                Dim admissionDate As Date = Nothing

                ' Both dates must parse under the current culture. If either fails, origin stays
                ' unknown.
                If Date.TryParse(specimenDateTextBox.Text, specimenDate) AndAlso Date.TryParse(admissionDateTextBox.Text, admissionDate) Then
                    ' Only calendar dates count, and time of day is dropped. Admission on the 1st
                    ' with specimen on the 2nd gives 1 day, so community; specimen on the 3rd
                    ' gives 2 days, so hospital.
                    Dim daysFromAdmission As Integer = specimenDate.Date.Subtract(admissionDate.Date).Days
                    If daysFromAdmission < 0 Then
                        ' Invalid date of admission – specimen collected before admission!
                        ' GLASS origin does not cover this combination – unknown
                    ElseIf daysFromAdmission < 2 Then
                        origin = GLASS.Library.StratifierCodes.Origin.CommunityDesc
                    Else
                        origin = GLASS.Library.StratifierCodes.Origin.HospitalDesc
                    End If
                Else
                    ' Either the specimen date or the date of admission are 
                    ' missing or have an invalid date format – unknown origin
                End If
            ' Any other non-empty code counts as community, whatever the dates say.
            Case Else
                ' Ambulatory or other unrecognized case, default origin for these cases is community
                origin = GLASS.Library.StratifierCodes.Origin.CommunityDesc
        End Select

        ' Finally, update the origin textbox value
        Frames(2).Controls.Find(GlassOriginFieldControlName, False)(0).Text = origin
    End Sub

#End Region

#Region "Structs"

    Public Class ListLengths
        Public Const Short_ As String = "Short"
        Public Const Standard As String = "Standard"
        Public Const Extended As String = "Extended"
        Public Const [GLASS] As String = "GLASS"
    End Class

    Public Class FrameTags
        Public Const Origin As String = "Origin"
        Public Const Location As String = "Location"
        Public Const Specimen As String = "Specimen"
        Public Const Microscopy As String = "Microscopy"
        Public Const Microbiology As String = "Microbiology"
        Public Const Other As String = "Other"
    End Class

#End Region

End Class
End Namespace
