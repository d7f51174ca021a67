Imports System.Collections.Generic
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Partial Public Class ClinicToAddress : Inherits ModelBase


    ''' <summary>
    ''' IsMailingAddress is nullable, so a link can leave the mailing flag unset as well as true or
    ''' false.
    ''' </summary>
    Public Sub New()
    End Sub

    <DataMember()>
    Public Overridable Property IsMailingAddress As Boolean?

    Private m_ClinicID As Integer
    <DataMember()>
    Public Overridable Property ClinicID As Integer
        Get
            Return m_ClinicID
        End Get
        Set(value As Integer)
            ' Object.Equals compares the two boxed Integers by value, so assigning the same ID
            ' does nothing. When the ID changes and the attached Clinic has a different ID, the
            ' Clinic is detached first, and through FixupClinic this link is removed from that
            ' clinic's ClinicToAddresses. For example, with Clinic.ID 7, setting ClinicID to 9
            ' makes Clinic Nothing and then sets m_ClinicID to 9.
            If Not Object.Equals(m_ClinicID, value) Then
                If Me.Clinic IsNot Nothing AndAlso Not Object.Equals(Me.Clinic.ID, value) Then
                    Me.Clinic = Nothing
                End If
                m_ClinicID = value
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property EffectiveDate As Date
    <DataMember()>
    Public Overridable Property ExpiryDate As Date?
    <DataMember()>
    Public Overridable Property AddressID As Integer
    Private m_Address As Address
    <DataMember()>
    Public Overridable Property Address() As Address
        Get
            Return m_Address
        End Get
        Set(value As Address)
            ' This is a reference comparison, so assigning the same Address instance again skips
            ' the fixup.
            If Not (m_Address Is value) Then
                Dim previousValue As Address = m_Address
                m_Address = value
                FixupAddress(previousValue)
            End If
        End Set
    End Property


    Private m_Clinic As Clinic
    ''' <summary>
    ''' Clinic has no DataMember attribute, so unlike ClinicID it is left out of data contract
    ''' serialization.
    ''' </summary>
    Public Overridable Property Clinic() As Clinic
        Get
            Return m_Clinic
        End Get
        Set(value As Clinic)
            If Not (m_Clinic Is value) Then
                Dim previousValue As Clinic = m_Clinic
                ' The field is set before FixupClinic runs. When FixupClinic then assigns
                ' ClinicID, the setter sees a Clinic whose ID matches and does not clear it again.
                m_Clinic = value
                FixupClinic(previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copies the new Address's ID into AddressID. Setting Address to Nothing leaves AddressID as
    ''' it was.
    ''' </summary>
    Private Sub FixupAddress(previousValue As Address)

        If Not Me.Address Is Nothing Then
            If Not Object.Equals(AddressID, Me.Address.ID) Then
                AddressID = Me.Address.ID
            End If
        End If

    End Sub


    ''' <summary>
    ''' Keeps both sides of the relation in step. It drops this link from the previous clinic's
    ''' collection, adds it once to the new clinic's collection (Contains prevents duplicates), and
    ''' copies the new clinic's ID into ClinicID. If a clinic's ClinicToAddresses is Nothing, that
    ''' side is left untouched.
    ''' </summary>
    Private Sub FixupClinic(previousValue As Clinic)
        If previousValue IsNot Nothing AndAlso previousValue.ClinicToAddresses IsNot Nothing AndAlso previousValue.ClinicToAddresses.Contains(Me) Then
            previousValue.ClinicToAddresses.Remove(Me)
        End If

        If Me.Clinic IsNot Nothing Then
            If Me.Clinic.ClinicToAddresses IsNot Nothing AndAlso Not Me.Clinic.ClinicToAddresses.Contains(Me) Then
                Me.Clinic.ClinicToAddresses.Add(Me)
            End If
            If Not Object.Equals(ClinicID, Me.Clinic.ID) Then
                ClinicID = Me.Clinic.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the stored link by this object's ID through the security data service. The in-memory
    ''' object and any clinic collection holding it are not changed.
    ''' </summary>
    Public Sub Delete()

        ''Use an interface so the testing framework can mock
        Dim DataService = DataServicesFactory.GetSecurityDataservice()
        DataService.DeleteClinicToAddress(ID)

    End Sub


End Class
