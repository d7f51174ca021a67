' Models a clinic's contact person for data-contract serialization: the clinic and person IDs, a
' title, the linked Person, and a list of phone link rows, one of which may be primary. The phone
' list is created in the constructor, and the getter creates it again if it is Nothing. Assigning
' the list copies it and flags the phone whose link ID equals PrimaryTelephoneID.
' AddTelephoneObject wraps a phone in a new link row and can move the primary flag to it.
' RemoveTelephoneObject finds a link by phone number and clears PrimaryTelephone if it held that
' number. Loading by clinic goes through the security data service.
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Partial Public Class ClinicContactPerson
    Inherits ModelBase
    ''' <summary>
    ''' The list starts out empty so that AddTelephoneObject, which writes to the field directly,
    ''' can add without going through the getter.
    ''' </summary>
    Public Sub New()
        m_Telephones = New List(Of ClinicContactPersonToPhone)
    End Sub
    Private _ClinicID As Int32
    <DataMember()>
    Public Overridable Property ClinicID As Int32
        Get
            Return _ClinicID
        End Get
        Set(value As Int32)
            _ClinicID = value
        End Set
    End Property
    Private m_PersonID As Int32
    <DataMember()>
    Public Overridable Property PersonID() As Int32
        Get
            Return m_PersonID
        End Get
        Set
            m_PersonID = Value
        End Set
    End Property
    Private _Title As String
    <DataMember()>
    Public Overridable Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property
    ''' <summary>
    ''' Backing list for the phone links; it is Nothing only after the setter has been given
    ''' Nothing, until the getter next runs.
    ''' </summary>
    Private m_Telephones As List(Of ClinicContactPersonToPhone)
    <DataMember()>
    Public Overridable Property ClinicContactPersonToPhones As List(Of ClinicContactPersonToPhone)
        Get
            If m_Telephones Is Nothing Then
                m_Telephones = New List(Of ClinicContactPersonToPhone)
            End If
            Return m_Telephones
        End Get
        Set(value As List(Of ClinicContactPersonToPhone))
            ' ToList builds a new list, so later adds or removes on the caller's list do not show
            ' up here, though the link objects themselves are shared.
            m_Telephones = If(value Is Nothing, Nothing, value.ToList)
            If m_Telephones IsNot Nothing AndAlso m_Telephones.Count > 0 Then
                ' The match reads PrimaryTelephoneID at the time the list is assigned, so that ID
                ' must already be set. For example, with PrimaryTelephoneID 5 and links with IDs 3
                ' and 5, only the phone of link 5 gets IsPrimary True; no other phone's flag is
                ' changed.
                Dim primaryPhone = m_Telephones.Where(Function(x) x.ID = PrimaryTelephoneID).FirstOrDefault
                If primaryPhone IsNot Nothing Then
                    primaryPhone.Phone.IsPrimary = True
                End If
            End If
        End Set
    End Property

    Private m_Person As Person
    <DataMember()>
    Public Overridable Property Person() As Person
        Get
            Return m_Person
        End Get
        Set
            m_Person = Value
        End Set
    End Property

    Private m_PrimaryTelephone As Phone
    <DataMember(Order:=11)>
    Public Property PrimaryTelephone() As Phone
        Get
            Return m_PrimaryTelephone
        End Get
        Set(value As Phone)
            ' Keeps PrimaryTelephoneID in step with the object: a phone with ID 9 sets the ID to
            ' 9, and Nothing clears it. Setting PrimaryTelephoneID alone does not change this
            ' property.
            m_PrimaryTelephone = value
            If value Is Nothing Then
                m_PrimaryTelephoneID = Nothing
            Else
                m_PrimaryTelephoneID = value.ID
            End If
        End Set
    End Property

    Private m_PrimaryTelephoneID As Nullable(Of Int32)
    <DataMember()>
    Public Property PrimaryTelephoneID() As Nullable(Of Int32)
        Get
            Return m_PrimaryTelephoneID
        End Get
        Set
            m_PrimaryTelephoneID = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies Person.ID into PersonID when they differ; nothing changes when Person is Nothing.
    ''' </summary>
    Private Sub FixupPerson(previousValue As Person)
        If Me.Person IsNot Nothing Then
            If Not Object.Equals(PersonID, Me.Person.ID) Then
                PersonID = Me.Person.ID
            End If
        End If
    End Sub

    Public Sub AddTelephoneObject(phone As Phone)
        AddTelephoneObject(phone, False)
    End Sub

    ''' <summary>
    ''' The phone goes into m_Telephones directly, so the list must not be Nothing at this point.
    ''' Adding the same phone twice creates two link rows. The old primary loses its flag before
    ''' PrimaryTelephone is replaced, because once the property is reassigned the old reference is
    ''' gone.
    ''' </summary>
    Public Sub AddTelephoneObject(phone As Phone, setPrimary As Boolean)
        Dim personphone As New ClinicContactPersonToPhone
        personphone.Phone = phone
        m_Telephones.Add(personphone)
        If setPrimary Then
            If Me.PrimaryTelephone IsNot Nothing Then
                Me.PrimaryTelephone.IsPrimary = False
            End If
            Me.PrimaryTelephone = phone
            phone.IsPrimary = True
        End If
    End Sub

    ''' <summary>
    ''' Links are matched by phone number, not by reference, and only the first match is removed.
    ''' Every link checked must have a Phone. A Nothing argument, or a number with no match, leaves
    ''' everything unchanged.
    ''' </summary>
    Public Sub RemoveTelephoneObject(phoneobj As Phone)
        If phoneobj IsNot Nothing Then
            Dim pCheck As ClinicContactPersonToPhone = Nothing
            If Me.ClinicContactPersonToPhones IsNot Nothing Then
                pCheck = Me.ClinicContactPersonToPhones.Where(Function(x) x.Phone.Number = phoneobj.Number).Select(Function(x) x).FirstOrDefault
            End If
            If pCheck IsNot Nothing Then
                m_Telephones.Remove(pCheck)
                If Me.PrimaryTelephone IsNot Nothing Then
                    ' When the removed number equals the primary's number, the primary is cleared,
                    ' which also clears PrimaryTelephoneID through that property's setter.
                    If Me.PrimaryTelephone.Number = pCheck.Phone.Number Then
                        Me.PrimaryTelephone = Nothing
                    End If
                End If
            End If
        End If
    End Sub

    Public Shared Function GetClinicContactPersonByClinicID(ClinicID As Integer) As ClinicContactPerson
        Return DataServicesFactory.GetSecurityDataservice.GetClinicContactPersonByClinicID(ClinicID)
    End Function
End Class
