Imports System.Security.Cryptography

<Serializable()> _
Public Class RandomPassword : Inherits ModelBase

    ' Define default min and max password lengths. 
    Private Shared DEFAULT_MIN_PASSWORD_LENGTH As Integer = 8
    Private Shared DEFAULT_MAX_PASSWORD_LENGTH As Integer = 10

    ' Define supported password characters divided into groups. 
    ' You can add (or remove) characters to (from) these groups. 
    Private Shared PASSWORD_CHARS_LCASE As String = "abcdefgijkmnopqrstwxyz"
    Private Shared PASSWORD_CHARS_UCASE As String = "ABCDEFGHJKLMNPQRSTWXYZ"
    Private Shared PASSWORD_CHARS_NUMERIC As String = "23456789"
    Private Shared PASSWORD_CHARS_SPECIAL As String = "@#$%^&+="

    Shared Sub New()
    End Sub

    Public Sub New()
    End Sub

    ''' <summary> 
    ''' Generates a random password. 
    ''' </summary> 
    ''' <param name="minLength">Minimum password length.</param> 
    ''' <returns>Randomly generated password.</returns> 
    Public Shared Function Generate(minLength As Integer, IncludeSpecialCharacters As Integer, IncludeNumbers As Integer, IncludeUpperCase As Integer, IncludeLowerCase As Integer) As String

        Dim Result As String

        If minLength <= 0 Then
            Return Nothing
        ElseIf minLength < IncludeLowerCase + IncludeSpecialCharacters + IncludeNumbers + IncludeUpperCase Then
            'Throw error if the requirement < minLength.
            Throw New ArgumentException("Invalid Password Settings in Configuration")
        End If

        'Build the pool of characters to include in the Random Password.
        Dim sb As New System.Text.StringBuilder()
        sb.Append(GetRandomCharsFromString(PASSWORD_CHARS_UCASE, IncludeUpperCase))
        sb.Append(GetRandomCharsFromString(PASSWORD_CHARS_NUMERIC, IncludeNumbers))
        sb.Append(GetRandomCharsFromString(PASSWORD_CHARS_SPECIAL, IncludeSpecialCharacters))
        sb.Append(GetRandomCharsFromString(PASSWORD_CHARS_LCASE, IncludeLowerCase))
        'Top the pool up to minLength with other letters and digits, so the draw below keeps every required character.
        If sb.Length < minLength Then
            Dim others As String = String.Concat((PASSWORD_CHARS_LCASE & PASSWORD_CHARS_UCASE & PASSWORD_CHARS_NUMERIC).Where(Function(c) sb.ToString().IndexOf(c) < 0))
            sb.Append(GetRandomCharsFromString(others, minLength - sb.Length))
        End If

        'Return the Random Password.
        Result = GetRandomCharsFromString(sb.ToString(), minLength)
        Return Result

    End Function

    ''' <summary>
    ''' Picks random characters from the allowed characters.
    ''' </summary>
    ''' <param name="allowedChars">Characters to pick from</param>
    ''' <param name="numOfChars">Total number of characters returned</param>
    Private Shared Function GetRandomCharsFromString(allowedChars As String, numOfChars As Integer) As String

        If numOfChars <= 0 Then Return String.Empty

        Dim nchar As Char
        Dim ch() As Char = allowedChars.ToCharArray()
        Dim passchars As ArrayList = New ArrayList(numOfChars - 1)
        Dim pos As Integer

        Using crypto_provider As RNGCryptoServiceProvider = _
        New RNGCryptoServiceProvider()

            ' Pick random characters until the specified number of target 
            ' characters have been found.
            If numOfChars > 0 Then
                For i As Integer = 0 To numOfChars - 1

Retry:
                    ' Generate a new random number. 
                    pos = GetRandomIndex(crypto_provider, allowedChars.Length)

                    nchar = ch(pos)

                    If passchars.IndexOf(nchar) = -1 Then
                        ' The character is not yet in the list, add it.
                        passchars.Add(nchar)
                    Else
                        ' The character is already in the list. Try to find
                        ' another one unless all potential characters have 
                        ' been picked.
                        If allowedChars.Length >= numOfChars Then
                            GoTo Retry
                        Else
                            passchars.Add(nchar)
                        End If
                    End If
                Next
            End If

        End Using

        ' Return a string representation of the randomly generated 
        ' password value. 
        Return String.Join(String.Empty, passchars.ToArray())

    End Function

    ''' <summary>
    ''' Returns a uniformly distributed random number from 0 to maxValue - 1.
    ''' </summary>
    Private Shared Function GetRandomIndex(crypto_provider As RNGCryptoServiceProvider, maxValue As Integer) As Integer

        If maxValue <= 0 Then Return 0

        Dim data(3) As Byte
        Dim range As UInteger = CUInt(maxValue)
        Dim limit As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod range)
        Dim value As UInteger

        Do
            crypto_provider.GetBytes(data)
            value = BitConverter.ToUInt32(data, 0)
        Loop While value >= limit

        Return CInt(value Mod range)

    End Function

End Class
