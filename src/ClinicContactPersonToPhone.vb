' Represents one link row between a clinic contact person and a phone, and keeps PhoneID
' consistent with the attached Phone object. Setting Phone stores the reference and then copies
' its ID into PhoneID. Setting PhoneID to a value that differs from the attached phone's ID
' detaches the phone.
Imports System
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Partial Public Class ClinicContactPersonToPhone
    Inherits ModelBase
    Public Sub New()
    End Sub
    Private _ClinicContactPersonID As Int32
    <DataMember()>
    Public Overridable Property ClinicContactPersonID As Int32
        Get
            Return _ClinicContactPersonID
        End Get
        Set(value As Int32)
            _ClinicContactPersonID = value
        End Set
    End Property

    Private m_PhoneID As Int32
    <DataMember()>
    Public Overridable Property PhoneID() As Int32
        Get
            Return m_PhoneID
        End Get
        Set
            ' Acts only on a change. For example, with Phone.ID 4, setting PhoneID to 7 drops
            ' Phone and then stores 7. When FixupPhone calls this setter, the value equals
            ' Phone.ID, so the phone is kept.
            If Not Object.Equals(m_PhoneID, Value) Then
                If Not Phone Is Nothing AndAlso Not Object.Equals(Phone.ID, Value) Then
                    Phone = Nothing
                End If
                m_PhoneID = Value
            End If
        End Set
    End Property
    Private m_Phone As Phone
    <DataMember()>
    Public Overridable Property Phone() As Phone
        Get
            Return m_Phone
        End Get
        Set
            ' The check is by reference, so assigning the same object again does nothing.
            ' Assigning Nothing leaves PhoneID at its old value, because FixupPhone acts only on a
            ' non-null phone.
            If Not Object.ReferenceEquals(m_Phone, Value) Then
                Dim previousValue As Phone = m_Phone
                m_Phone = Value
                FixupPhone(previousValue)
            End If
        End Set
    End Property

    Private Sub FixupPhone(previousValue As Phone)
        If Phone IsNot Nothing Then
            If Not Object.Equals(PhoneID, Phone.ID) Then
                PhoneID = Phone.ID
            End If
        End If
    End Sub

    Public Shared Function GetClinicContactPersonToPhone(ClinicContactPersonToPhoneID As Integer) As ClinicContactPersonToPhone
        Return New ClinicContactPersonToPhone
    End Function

End Class
