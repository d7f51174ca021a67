''' <summary>
''' Contact and address details for a family, keyed by FamilyID, with the state stored as an ID and
''' flags for whether the family prefers emails and accepts text messages.
''' </summary>
Public Class TelehealthFamilyDemographic
    Inherits ModelBase
    Public Property FamilyID As Integer
    Public Property FirstName As String
    Public Property LastName As String
    Public Property StreetAddress1 As String
    Public Property StreetAddress2 As String
    Public Property City As String
    Public Property StateID As Integer
    Public Property ZipCode As String
    Public Property PhoneNumber As String
    Public Property EmailAddress As String
    Public Property MiddleInitial As String
    Public Property PreferEmails As Boolean
    Public Property AcceptTexts As Boolean
End Class
