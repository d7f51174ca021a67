' Links a local agency contact person to a phone, with an active flag, and keeps PhoneID and the
' Phone reference consistent in both directions. Setting Phone copies its ID into PhoneID. Setting
' PhoneID to a value that differs from the loaded Phone's ID drops that Phone.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Public Class LocalAgencyContactPersonToPhone
    Inherits ModelBase

    <DataMember()> _
    Public Overridable Property LocalAgencyContactPersonID As Integer
        Get
            Return Me._LocalAgencyContactPersonID
        End Get
        Set(value As Integer)
            Me._LocalAgencyContactPersonID = value
        End Set
    End Property
    Private _LocalAgencyContactPersonID As Integer

    <DataMember()> _
    Public Overridable Property PhoneID As Integer
        Get
            Return m_PhoneID
        End Get
        Set(value As Integer)
            If Not Object.Equals(m_PhoneID, value) Then
                If Me.Phone IsNot Nothing AndAlso Not Object.Equals(Me.Phone.ID, value) Then
                    Me.Phone = Nothing
                End If
                ' This the dependent and we should be able to shove a null in here if we want to.
                Me.m_PhoneID = value

            End If
        End Set
    End Property
    Private m_PhoneID As Integer

    <DataMember()> _
    Public Overridable Property IsActive As Boolean

    <DataMember()> _
    Public Overridable Property Phone As Phone
        Get
            Return Me.m_Phone
        End Get
        Set(value As Phone)
            If Not (Object.ReferenceEquals(Me.m_Phone, value)) Then
                Dim _previousValue As Phone = Me.m_Phone
                Me.m_Phone = value
                ' The fixup runs after the field is assigned, so the PhoneID setter sees the new
                ' Phone with a matching ID and keeps it. For example, assigning a Phone with ID 7
                ' while PhoneID is 0 sets PhoneID to 7. Setting PhoneID to 9 later clears Phone
                ' and stores 9.
                FixupPhone(_previousValue)
            End If
        End Set
    End Property
    Private Sub FixupPhone(previousValue As Phone)

        ' Setting Phone to Nothing leaves PhoneID as it was.
        If Me.Phone IsNot Nothing Then
            If Not Object.Equals(Me.PhoneID, Me.Phone.ID) Then
                Me.PhoneID = Me.Phone.ID
            End If
        End If

    End Sub
    Private m_Phone As Phone

    Public Shared Function GetLocalAgencyContactPersonToPhone(LocalAgencyContactPersonToPhoneID As Integer) As LocalAgencyContactPersonToPhone

        Dim _result As New LocalAgencyContactPersonToPhone
        Return _result

    End Function

End Class
