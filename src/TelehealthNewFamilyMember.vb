''' <summary>
''' Holds the details entered for a person being added to a family, with an optional category ID and
''' its overridable object.
''' </summary>
Public Class TelehealthNewFamilyMember
    Inherits ModelBase

    Property FamilyID As Integer
    Public Property FirstName As String
    Public Property LastName As String
    Public Property DateOfBirth As Date
    Public Property Gender As String
    Public Property IsChild As Boolean
    Public Property IsFosterChild As Boolean
    ''' <summary>
    ''' This stays Nothing when not needed, and nothing here ties it to IsFosterChild.
    ''' </summary>
    Public Property FosterCareEntryDate As Date?
    Public Property IsAdultParticipating As Boolean
    Public Property ctTelehealthWICCategoryID As Integer?
    Public Property MiddleInitial As String
    Public Property ParticipationStatus As String

    Public Overridable Property ctTelehealthWICCategory As ctTelehealthWICCategory

End Class
