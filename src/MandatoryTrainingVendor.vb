' Carries vendor and violation data through DataContract serialization, and derives a display code
' from the serialized violation fields.
Imports System.Runtime.Serialization

<DataContract()> Public Class MandatoryTrainingVendor

    <DataMember()> Public Property VendorID As Integer
    <DataMember()> Public Property VendorName As String


    <DataMember()> Public Property ViolationDescription As String
    <DataMember()> Public Property VendorViolationID As Integer
    <DataMember()> Public Property ViolationTypeID As Integer

    ' Added Property to Identify the Violation ID
    <DataMember()> Public Property ViolationID As Integer

    ''' <summary>
    ''' Has no DataMember attribute, so DataContractSerializer leaves it out and it is recomputed
    ''' after deserialization.
    ''' </summary>
    Public ReadOnly Property ViolationIdentifier As String
        Get
            ' Type 1 gets "F" and every other type gets "S", with the ID zero-padded to at least
            ' three digits: ID 7 gives "F007", and 1234 gives "S1234" because PadLeft never
            ' truncates.
            If Me.ViolationTypeID = 1 Then
                Return "F" & Me.ViolationID.ToString.PadLeft(3, "0"c)
            Else
                Return "S" & Me.ViolationID.ToString.PadLeft(3, "0"c)
            End If
        End Get
    End Property


End Class
