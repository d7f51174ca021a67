' Links a local agency to a phone, with an active flag. PhoneID and the Phone reference are kept
' in agreement the same way as in LocalAgencyContactPersonToPhone. LocalAgencyID is a plain value
' with no agency object behind it.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Public Class LocalAgencyToPhone
    Inherits ModelBase

    <DataMember()> _
    Public Overridable Property LocalAgencyID As Integer
        Get
            Return Me._LocalAgencyID
        End Get
        Set(value As Integer)
            Me._LocalAgencyID = value
        End Set
    End Property
    Private _LocalAgencyID As Integer

    <DataMember()> _
    Public Overridable Property PhoneID As Integer
        Get
            Return m_PhoneID
        End Get
        Set(value As Integer)
            ' A new PhoneID that differs from a loaded Phone's ID discards that Phone. For
            ' example, a Phone with ID 4 and PhoneID then set to 5 leaves Phone Nothing and
            ' PhoneID 5. Setting the current value again does nothing.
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
                FixupPhone(_previousValue)
            End If
        End Set
    End Property
    Private Sub FixupPhone(previousValue As Phone)

        ' Only a non-null Phone updates PhoneID, so clearing Phone keeps the old ID.
        If Me.Phone IsNot Nothing Then
            If Not Object.Equals(Me.PhoneID, Me.Phone.ID) Then
                Me.PhoneID = Me.Phone.ID
            End If
        End If

    End Sub
    Private m_Phone As Phone

    Public Shared Function GetLocalAgencyToPhone(LocalAgencyToPhoneID As Integer) As LocalAgencyToPhone

        Dim _result As New LocalAgencyToPhone
        Return _result

    End Function

End Class
