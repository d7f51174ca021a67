Imports System.Text.RegularExpressions

Namespace Global.Tormevo.Framework.Formatting
    ''' <summary>
    ''' US display formats for phone numbers, names and addresses.
    ''' </summary>
    Public Class US

        ''' <summary>
        ''' Ten digits give (804) 555-1234, seven give 555-1234, and eleven starting with 1 drop the
        ''' 1 and give the ten-digit form. Anything else, Nothing included, comes back trimmed and
        ''' otherwise unchanged.
        ''' </summary>
        Public Shared Function FormatPhoneNumber(ByVal phoneNumber As String) As String
            Dim text As String = If(phoneNumber, String.Empty).Trim()
            Dim digits As String = Regex.Replace(text, "[^0-9]", String.Empty)
            If digits.Length = 11 AndAlso digits.StartsWith("1") Then digits = digits.Substring(1)
            Select Case digits.Length
                Case 10
                    Return String.Format("({0}) {1}-{2}", digits.Substring(0, 3), digits.Substring(3, 3), digits.Substring(6))
                Case 7
                    Return String.Format("{0}-{1}", digits.Substring(0, 3), digits.Substring(3))
                Case Else
                    Return text
            End Select
        End Function

        ''' <summary>
        ''' A phone field for display, in the format of FormatPhoneNumber.
        ''' </summary>
        Public Shared Function FormatPhone(ByVal phone As String) As String
            Return FormatPhoneNumber(phone)
        End Function

        ''' <summary>
        ''' "First Middle Last Suffix", or "Last, First Middle Suffix" when lastNameFirst is True.
        ''' Empty parts and their spaces are left out.
        ''' </summary>
        Public Shared Function FormatFullName(ByVal firstName As String, ByVal middleName As String, ByVal lastName As String, ByVal suffix As String, ByVal lastNameFirst As Boolean) As String
            Dim givenNames As String = JoinParts(" ", firstName, middleName)
            If lastNameFirst Then
                Return JoinParts(" ", JoinParts(", ", lastName, givenNames), suffix)
            End If
            Return JoinParts(" ", givenNames, lastName, suffix)
        End Function

        ''' <summary>
        ''' The street lines, then "City, ST 12345", then the county, each non-empty part on its
        ''' own line joined by lineSeparator. upperCase turns the whole address to capitals.
        ''' </summary>
        Public Shared Function FormatAddress(ByVal lineSeparator As String, ByVal addressLine1 As String, ByVal addressLine2 As String, ByVal addressLine3 As String, ByVal city As String, ByVal county As String, ByVal state As String, ByVal zipCode As String, ByVal upperCase As Boolean) As String
            Dim cityLine As String = JoinParts(", ", city, JoinParts(" ", state, zipCode))
            Dim address As String = JoinParts(lineSeparator, addressLine1, addressLine2, addressLine3, cityLine, county)
            Return If(upperCase, address.ToUpper(), address)
        End Function

        ''' <summary>
        ''' The trimmed, non-empty parts joined by separator.
        ''' </summary>
        Friend Shared Function JoinParts(ByVal separator As String, ByVal ParamArray parts As String()) As String
            Return String.Join(separator, parts.Where(Function(p) Not String.IsNullOrWhiteSpace(p)).Select(Function(p) p.Trim()))
        End Function

    End Class
End Namespace
