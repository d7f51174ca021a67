' Links a clinic to a phone and keeps the PhoneID key and the Phone object consistent. Setting
' Phone copies its ID into PhoneID through FixupPhone. Setting PhoneID to a value that differs
' from the attached Phone's ID detaches that Phone.
Imports System.Runtime.Serialization
Imports System.ServiceModel

<Serializable()>
<DataContract()>
Public Class ClinicToPhone
    Inherits ModelBase

    Private _ClinicID As Integer = Nothing
    <DataMember()>
    Public Overridable Property ClinicID() As Integer
        Get
            Return _ClinicID
        End Get
        Set(value As Integer)
            _ClinicID = value
        End Set
    End Property

    Private m_PhoneID As Integer = Nothing
    <DataMember()>
    Public Overridable Property PhoneID() As Integer
        Get
            Return m_PhoneID
        End Get
        Set(value As Integer)
            ' Setting an unchanged value does nothing. A different value drops a Phone whose ID no
            ' longer matches: with Phone.ID 7, setting PhoneID to 3 leaves Phone as Nothing.
            If Not Object.Equals(m_PhoneID, value) Then
                If Me.Phone IsNot Nothing AndAlso Not Object.Equals(Me.Phone.ID, value) Then
                    Me.Phone = Nothing
                End If
                m_PhoneID = value
            End If
        End Set
    End Property

    Private _IsActive As Boolean
    <DataMember()>
    Public Overridable Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get

        Set(value As Boolean)
            _IsActive = value
        End Set
    End Property

    Private m_Phone As Phone
    <DataMember()> _
    Public Overridable Property Phone As Phone
        Get
            Return m_Phone
        End Get

        Set(value As Phone)
            If Not (m_Phone Is value) then
              Dim previousValue As Phone = m_Phone
              ' m_Phone is assigned before FixupPhone runs, so when FixupPhone sets PhoneID the
              ' setter sees the new Phone with a matching ID and keeps it. Setting Phone to
              ' Nothing leaves PhoneID unchanged.
              m_Phone = value
              FixupPhone(previousValue)
            End If
        End Set
    End Property
  Private Sub FixupPhone(ByVal previousValue As Phone)

        If (Not Me.Phone Is Nothing) Then

            If Not Object.Equals(Me.PhoneID, Me.Phone.ID) Then
                Me.PhoneID = Me.Phone.ID
            End If

        End If
    End Sub


    Public Shared Function GetClinicPhoneByClinicID(ByVal ClinicID As Integer) As Phone
        Dim Phone As New Phone
        Phone = DataServicesFactory.GetAppointmentDataService().GetClinicPhoneByClinicID(ClinicID)
        return Phone

    End Function

    Public Sub Delete()
        DataServicesFactory.GetSecurityDataservice().DeleteClinicToPhone(Me.ID)
    End Sub

End Class
