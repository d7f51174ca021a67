' Serializable record pairing a bloodwork due date with its ID and certification ID.
Imports System.Runtime.Serialization

<DataContract()>
Public Class BloodworkDueDetail
    <DataMember()> Public Property ID As Integer
    <DataMember()> Public Property DueDate As DateTime
    <DataMember()> Public Property CertificationID As Integer

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets all three members in one call, taking ID, due date, then certification ID.
    ''' </summary>
    Public Sub New(_id As Integer, _duedate As DateTime, _certid As Integer)
        ID = _id
        DueDate = _duedate
        CertificationID = _certid
    End Sub

End Class
