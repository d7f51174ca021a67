''' <summary>
''' Holds one person record as flat strings and derives three values from them: the participant id
''' (identifier plus check digit), the ethnicity display name (looked up through CndsPersonHelper)
''' and a birth date parsed from the stored date string. The record keeps no state beyond its
''' properties.
''' </summary>
Public Class CndsPerson
    Public Property Identifier As String
    Public Property CheckDigit As String
    Public Property CurrentStatusCode As String
    Public Property SoundexId As String
    Public Property LastName As String
    Public Property FirstName As String
    Public Property MiddleInitial As String
    Public Property NameSuffix As String
    Public Property PrimarySSN As String
    Public Property DateOfBirthString As String
    Public Property SexCode As String
    Public Property Ethnicity As String
    Public Property LanguagePreference As String
    Public Property RaceCodes As String
    Public ReadOnly Property EthnicityName As String
        Get
            Return CndsPersonHelper.GetEthnicityNameFromCode(Ethnicity)
        End Get
    End Property
    Public ReadOnly Property ParticipantId As String
        Get
            ' Plain string concatenation, for example "12345" and "7" give "123457". If either
            ' part is Nothing it adds no text.
            Return Identifier + CheckDigit
        End Get
    End Property
    Public Property IndividualId As Integer
    Public Property NewParticipantId As String

    Public ReadOnly Property DateOfBirth As Date?
        Get
            ' Returns Nothing when no date string is set, so callers get no date rather than an
            ' exception.
            If Me Is Nothing Or String.IsNullOrEmpty(Me.DateOfBirthString) Then
                Return Nothing
            End If
            Dim t As String = Me.DateOfBirthString
            ' Parses by fixed position in the yyyyMMdd layout, for example "19850312" gives 1985,
            ' 3 and 12. A string shorter than eight characters, with non-digits, or with an
            ' impossible month or day throws.
            Dim yyyy As Integer = Integer.Parse(t.Substring(0, 4))
            Dim mm As Integer = Integer.Parse(t.Substring(4, 2))
            Dim dd As Integer = Integer.Parse(t.Substring(6, 2))
            Return New Date(yyyy, mm, dd)
        End Get
    End Property

End Class
