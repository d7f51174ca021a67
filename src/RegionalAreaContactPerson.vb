' Represents a person who serves as a contact for a regional area, with a title, flags and a list
' of phones, one of which may be primary. PersonID and Person are kept in step: assigning a Person
' copies its ID through FixupPerson, and assigning a different PersonID drops a Person that no
' longer matches. The primary phone is held both as an object and as an ID. AddTelephoneObject and
' RemoveTelephoneObject update the list, those two members and the phones' IsPrimary flags
' together.
Imports System.Runtime.Serialization

<Serializable>
<DataContract>
Public Class RegionalAreaContactPerson
    Inherits ModelBase

    Sub New()
        MyBase.New()
    End Sub


#Region "Properties"
    <DataMember()>
    Public Overridable Property RegionalAreaID As Integer

    <DataMember()>
    Public Overridable Property PersonID As Integer
        Get
            Return Me.m_PersonID
        End Get
        Set(value As Integer)
            ' An equal ID skips everything. Otherwise a held Person with another ID is cleared
            ' before the new ID is stored; for example, a Person with ID 3 is dropped when
            ' PersonID is set to 9.
            If Not Object.Equals(Me.m_PersonID, value) Then
                If Me.Person IsNot Nothing Then
                    If Not Object.Equals(Me.Person.ID, value) Then Me.Person = Nothing
                End If
                Me.m_PersonID = value
            End If
        End Set
    End Property
    Friend m_PersonID As Integer

    <DataMember()>
    Public Overridable Property Title() As String

    <DataMember()>
    Public Overridable Property IsActive() As Boolean

    <DataMember()>
    Public Overridable Property IsPrimary() As Boolean?

    <DataMember()>
    Public Overridable Property Telephones As IList(Of Phone)
        Get
            ' Creates the list when the field is Nothing, so reads of Telephones never return
            ' Nothing.
            If m_Telephones Is Nothing Then
                m_Telephones = New List(Of Phone)
            End If
            Return m_Telephones
        End Get
        Set
            ' Stores a copy made by ToList, so later changes to the caller's collection do not
            ' reach this list, and a Nothing value throws. The phone whose ID equals
            ' PrimaryTelephoneID is flagged primary. Other phones keep their flags, and
            ' PrimaryTelephone is not updated.
            m_Telephones = Value.ToList
            If m_Telephones IsNot Nothing AndAlso m_Telephones.Count > 0 Then
                Dim Phone = m_Telephones.Where(Function(x) x.ID = Me.PrimaryTelephoneID).FirstOrDefault
                If Phone IsNot Nothing Then Phone.IsPrimary = True
            End If
        End Set
    End Property
    Private m_Telephones As List(Of Phone) = New List(Of Phone)

    <DataMember()>
    Public Overridable Property Person As Person
        Get
            Return Me.m_Person
        End Get
        Set(value As Person)
            If Not (Me.m_Person Is value) Then
                Dim previousValue As Person = Me.m_Person
                Me.m_Person = value
                FixupPerson(previousValue)
            End If
        End Set
    End Property
    Friend m_Person As Person

    ''' <summary>
    ''' Order 11 makes this member deserialize last, so it overwrites PrimaryTelephoneID, except
    ''' that a received Nothing keeps the received ID. IsPrimary flags and Telephones are left
    ''' untouched.
    ''' </summary>
    <DataMember(Order:=11)>
    Public Property PrimaryTelephone As Phone
        Get
            Return Me.m_PrimaryTelephone
        End Get
        Set
            ' Outside deserialization, Nothing also clears PrimaryTelephoneID. A non-null phone
            ' always overwrites the ID with its own ID.
            Me.m_PrimaryTelephone = Value

            If Value Is Nothing Then
                If Not Me.m_Deserializing Then Me.m_PrimaryTelephoneID = Nothing
            Else
                Me.m_PrimaryTelephoneID = Value.ID
            End If
        End Set
    End Property
    Private m_PrimaryTelephone As Phone
    ''' <summary>
    ''' Raised by the two callbacks below for the whole read, and read only by the PrimaryTelephone
    ''' setter. NonSerialized keeps it out of binary serialization.
    ''' </summary>
    <NonSerialized()> Private m_Deserializing As Boolean

    <OnDeserializing()>
    Private Sub OnDeserializingPrimaryTelephone(context As StreamingContext)
        Me.m_Deserializing = True
    End Sub

    <OnDeserialized()>
    Private Sub OnDeserializedPrimaryTelephone(context As StreamingContext)
        Me.m_Deserializing = False
    End Sub

    <DataMember()>
    Public Property PrimaryTelephoneID As Integer?
        Get
            Return Me.m_PrimaryTelephoneID
        End Get
        Set
            Me.m_PrimaryTelephoneID = Value
        End Set
    End Property
    Friend m_PrimaryTelephoneID As Integer?

#End Region

#Region "Private Methods"


    ''' <summary>
    ''' Copies the new Person's ID through the PersonID setter. Because the IDs then match, that
    ''' setter keeps this Person. Nothing leaves PersonID unchanged.
    ''' </summary>
    Private Sub FixupPerson(previousValue As Person)
        If Me.Person IsNot Nothing Then
            If Not Object.Equals(Me.PersonID, Me.Person.ID) Then Me.PersonID = Me.Person.ID
        End If
    End Sub

#End Region

#Region "Public Methods"

    Public Sub AddTelephoneObject(phone As Phone)
        AddTelephoneObject(phone, False)
    End Sub

    Public Sub AddTelephoneObject(phone As Phone, setPrimary As Boolean)

        ' The phone is appended with no duplicate check. With setPrimary False, no primary state
        ' changes.
        Me.m_Telephones.Add(phone)

        If setPrimary Then

            ' Clears the flag on the current primary object. It also clears the flag on any other
            ' listed phone whose ID equals the stored primary ID, such as a separate instance with
            ' ID 7 when PrimaryTelephoneID is 7. The new phone is left out, so its flag is not
            ' cleared.
            If Me.PrimaryTelephone IsNot Nothing Then
                Me.PrimaryTelephone.IsPrimary = False
            End If
            For Each entry As Phone In Me.m_Telephones.Where(Function(x) x IsNot phone AndAlso Me.PrimaryTelephoneID.HasValue AndAlso x.ID = Me.PrimaryTelephoneID.Value)
                entry.IsPrimary = False
            Next

            ' Goes through the PrimaryTelephone setter, which also overwrites PrimaryTelephoneID
            ' with phone.ID.
            Me.PrimaryTelephone = phone
            phone.IsPrimary = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the same instance if it is held, else the first phone of equal value. The primary is
    ''' cleared if it is that phone or carries the saved (non-zero) primary ID; IsPrimary flags stay as they are.
    ''' </summary>
    Public Sub RemoveTelephoneObject(phone As Phone)

        If phone Is Nothing Then Return

        Dim existingPhone As Phone = Nothing

        If Me.Telephones.Contains(phone) Then
            existingPhone = phone
        Else
            ' Try match by value
            existingPhone =
                    Me.Telephones.Where(
                        Function(_Ph) _Ph.IsValueSameAs(phone)).FirstOrDefault
        End If

        If existingPhone IsNot Nothing Then
            Me.m_Telephones.Remove(existingPhone)

            ' An instance match covers phones not yet saved. The ID test needs a non-zero ID, so
            ' an ID of 0 cannot clear a primary that is merely stored as 0. Clearing through the
            ' setter also sets PrimaryTelephoneID to Nothing.
            If (Me.PrimaryTelephone IsNot Nothing AndAlso Me.PrimaryTelephone Is existingPhone) OrElse (existingPhone.ID <> 0 AndAlso Me.PrimaryTelephoneID.HasValue AndAlso existingPhone.ID = Me.PrimaryTelephoneID.Value) Then
                Me.PrimaryTelephone = Nothing
            End If

        End If

    End Sub

#End Region

End Class
