Imports System.Security.Cryptography
Imports System.Text

Namespace CALNEVIO
Class Hashing
    Implements IDisposable
    Private ReadOnly hasher As New SHA256Managed()
    ''' <summary>
    ''' Bound 32 declares 33 bytes, indices 0 to 32; a user salt replaces this array.
    ''' </summary>
    Private ReadOnly salt(32) As Byte
    Private ReadOnly m_UserProvidedSaltString As String

    Private Const DefaultOutputLength As Integer = 10

    Public ReadOnly Property UserProvidedSaltString As String
        Get
            Return m_UserProvidedSaltString
        End Get
    End Property

    Public Sub New(Optional ByVal nonRandomSalt As String = "")
        If String.IsNullOrEmpty(nonRandomSalt) Then
            ' Crear una sal completamente aleatoria de 33 bytes
            Me.m_UserProvidedSaltString = String.Empty
            Using keyGen As RandomNumberGenerator = RandomNumberGenerator.Create()
                keyGen.GetBytes(Me.salt)
            End Using
        Else
            ' Crear una sal a partir de la cadena suministrada por el usuario
            Me.m_UserProvidedSaltString = nonRandomSalt
            ' The salt is the UTF-16 bytes of the string, so the same string always gives the same
            ' codes; a random salt gives different codes per instance.
            Me.salt = ConvertStringToBytes(nonRandomSalt)
        End If
    End Sub


    ''' <summary>
    ''' Genera un hash desde una cadena de entrada.
    ''' </summary>
    ''' <param name="input">Cadena de entrada que será hasheada.</param>
    ''' <param name="outputLength">Longitud del resultado.</param>
    ''' <param name="hexadecimalOutput">Hash en formato hexadecimal</param>
    ''' <returns>Una cadena hasheada a partir de la entrada y la sal.</returns>
    Public Function HashString(ByVal input As String, Optional ByVal outputLength As Integer = DefaultOutputLength, Optional ByVal paddingCharacter As Char = "0"c, Optional ByVal includeUnderscores As Boolean = True, Optional ByVal hexadecimalOutput As Boolean = False) As String
        If outputLength < 1 Then
            Throw New ArgumentException($"Invalid output length: '{outputLength}'")
        End If
        Dim sb As New StringBuilder()

        '' Calcular el conjunto de bytes usado para generar el hash elaborando
        '' la sal la cual es un arreglo de bytes, y concatenándola con los
        '' bytes obtenidos de la cadena de entrada del usuario

        '' convertir entrada a bytes
        Dim inputBytes = ConvertStringToBytes(input)
        '' concatenar sal con bytes de entrada
        Dim hashSource = salt.Concat(inputBytes).ToArray()
        '' genera hash SHA256
        Dim hashBytes = hasher.ComputeHash(hashSource)

        For hashByteIndex = 0 To Math.Min(outputLength, hashBytes.Length) - 1
            If hexadecimalOutput Then
                sb.Append($"{hashBytes(hashByteIndex):X2}")
            Else
                ' Decimal bytes take one to three digits, so the check below often ends the loop
                ' early; bytes 171 and 5 give "1715".
                sb.Append($"{Convert.ToUInt16(hashBytes(hashByteIndex))}")
            End If

            If sb.Length >= outputLength Then
                Exit For
            End If
        Next

        Dim result = sb.ToString().PadLeft(outputLength, paddingCharacter)
        ' Keeps the last outputLength characters; "1715093" at length 5 becomes "15093".
        result = result.Substring(result.Length - outputLength)

        If includeUnderscores AndAlso outputLength >= 2 Then
            ' Keeps the first outputLength - 2 characters, so the result with underscores is still
            ' outputLength long; outputLength 1 has no room for underscores.
            Return $"_{result.Remove(outputLength - 2)}_"
        Else
            Return result
        End If
    End Function

    Private Function ConvertStringToBytes(
                data As String) As Byte()
        Return Encoding.Unicode.GetBytes(data)
    End Function

    '' deshecha recursos

    Private disposedValue As Boolean ' Para detectar llamadas redundantes

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If hasher IsNot Nothing Then
                    hasher.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
