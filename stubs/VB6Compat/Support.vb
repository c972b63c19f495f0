' Stand-in for the Support module of Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library, not on
' Mono/Linux): VB6.Format with VB6 date formats, GetItemString and FontChangeName.
' Only the members the forms call.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>The text shown for the item at Index of a list or combo box.</summary>
        Public Function GetItemString(ByVal Ctl As Control, ByVal Index As Integer) As String
            Return CType(Ctl, ListControl).GetItemText(ItemsOf(Ctl)(Index))
        End Function

        Private Function ItemsOf(ByVal Ctl As Control) As IList
            If TypeOf Ctl Is ComboBox Then Return CType(Ctl, ComboBox).Items
            Return CType(Ctl, ListBox).Items
        End Function

        Public Function FontChangeName(ByVal CurrentFont As Font, ByVal Name As String) As Font
            Return New Font(Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet, CurrentFont.GdiVerticalFont)
        End Function

        ''' <summary>
        ''' VB6's Format: a date is written with VB6's date codes (d dd ddd dddd, m mm mmm mmmm, y = day of the year,
        ''' yy yyyy, h hh, n nn or m after h = minutes, s ss, / and : as the local separators, "text" and \c literal);
        ''' any other value goes to Strings.Format.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Not TypeOf Expression Is Date OrElse Style = String.Empty Then Return Strings.Format(Expression, Style)
            Dim d As Date = CDate(Expression)
            Dim dtf As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            Dim sb As New System.Text.StringBuilder
            Dim afterHour As Boolean = False
            Dim i As Integer = 0
            While i < Style.Length
                Dim c As Char = Char.ToLowerInvariant(Style(i))
                Dim n As Integer = 1
                While i + n < Style.Length AndAlso Char.ToLowerInvariant(Style(i + n)) = c AndAlso "dmyhns".IndexOf(c) >= 0
                    n += 1
                End While
                Select Case c
                    Case "d"c
                        sb.Append(If(n = 1, d.Day.ToString(), If(n = 2, d.Day.ToString("00"), If(n = 3, dtf.GetAbbreviatedDayName(d.DayOfWeek), dtf.GetDayName(d.DayOfWeek)))))
                    Case "m"c
                        If afterHour AndAlso n <= 2 Then
                            sb.Append(d.Minute.ToString(New String("0"c, n)))
                        Else
                            sb.Append(If(n = 1, d.Month.ToString(), If(n = 2, d.Month.ToString("00"), If(n = 3, dtf.GetAbbreviatedMonthName(d.Month), dtf.GetMonthName(d.Month)))))
                        End If
                    Case "y"c
                        sb.Append(If(n = 1, d.DayOfYear.ToString(), If(n = 2, (d.Year Mod 100).ToString("00"), d.Year.ToString())))
                    Case "h"c
                        sb.Append(d.Hour.ToString(New String("0"c, Math.Min(n, 2))))
                    Case "n"c
                        sb.Append(d.Minute.ToString(New String("0"c, Math.Min(n, 2))))
                    Case "s"c
                        sb.Append(d.Second.ToString(New String("0"c, Math.Min(n, 2))))
                    Case "/"c
                        sb.Append(dtf.DateSeparator)
                    Case ":"c
                        sb.Append(dtf.TimeSeparator)
                    Case """"c
                        Dim closing As Integer = Style.IndexOf(""""c, i + 1)
                        If closing < 0 Then closing = Style.Length
                        sb.Append(Style, i + 1, closing - i - 1)
                        n = closing - i + 1
                    Case "\"c
                        If i + 1 < Style.Length Then sb.Append(Style(i + 1))
                        n = 2
                    Case Else
                        sb.Append(Style(i))
                End Select
                If "dmyhns".IndexOf(c) >= 0 Then afterHour = (c = "h"c)
                i += n
            End While
            Return sb.ToString()
        End Function

    End Module

End Namespace
