' Base for fixed-width text sections: subclasses must render themselves via ToString, fitting each
' field to an exact width with ClampString, and they share one Hashing instance built with the
' yyyyMMdd format.
Imports CALNEVIO.CALSAZA.Code

Namespace CALNEVIO.CALSAZA.Components
    Public MustInherit Class SectionTemplate
        Protected Const PaddingCharacter As Char = " "c
        Protected Const PaddingZeroCharacter As Char = "0"c


        Protected Const DateFormatString As String = "yyyyMMdd"
        Protected Const DateStringLength As Integer = 8

        Friend Shared ReadOnly Property CALSAZA_Hasher() As Hashing = New Hashing(DateFormatString)

        Public Overrides MustOverride Function ToString() As String

        ''' <summary>
        ''' Left-pads, then keeps the rightmost outputLength characters, so overlong input loses its
        ''' left end: "12345" at width 3 gives "345", and "7" at width 3 with '0' gives "007"; null
        ''' gives all padding.
        ''' </summary>
        Protected Shared Function ClampString(ByVal input As String, ByVal outputLength As Integer, Optional ByVal paddingChar As Char = PaddingCharacter) As String
            If (String.IsNullOrEmpty(input)) Then
                input = String.Empty
            End If

            input = input.PadLeft(outputLength, paddingChar)
            Return input.Substring(input.Length - outputLength)
        End Function
    End Class
End Namespace
