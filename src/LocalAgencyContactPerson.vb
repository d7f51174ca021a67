' Holds a local agency's contact person as a serializable record and keeps two pairs of values in
' step: the Person object with PersonID, and the PrimaryTelephone object with PrimaryTelephoneID.
' Setting Person pushes its ID into PersonID, while setting a different PersonID drops a Person
' whose ID no longer matches. Telephones is the phone list. AddTelephoneObject and
' RemoveTelephoneObject change it and move the primary marker, and the Telephones setter marks the
' phone whose ID equals PrimaryTelephoneID. The deserializing callbacks mark a window in which
' clearing PrimaryTelephone leaves the received ID alone.
Imports System.Runtime.Serialization
Imports System.Linq
Imports System.Collections.Generic

<DataContract()>
<Serializable()>
Public Partial Class LocalAgencyContactPerson
    Inherits ModelBase

    Public Sub New()
        ' The list exists from construction, so AddTelephoneObject can add to m_Telephones
        ' directly; the Telephones getter also recreates it whenever it is Nothing.
        m_Telephones = New List(Of Phone)
    End Sub

    Private _LocalAgencyID As Int32
    <DataMember()>
    Public Overridable Property LocalAgencyID() As Int32
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Int32)
            _LocalAgencyID = value
        End Set
    End Property
    Private m_PersonID As Int32
    <DataMember()>
    Public Overridable Property PersonID As Int32
        Get
            Return m_PersonID
        End Get
        Set(value As Int32)
            If Not Object.Equals(m_PersonID, value) Then
                ' A Person whose ID matches the new value is kept, which lets FixupPerson write
                ' PersonID without undoing the Person it came from. Example: with Person.ID 7,
                ' setting PersonID from 3 to 7 keeps Person; a later set to 9 clears it and stores
                ' 9.
                If Person IsNot Nothing AndAlso Not Object.Equals(Person.ID, value) Then
                    Person = Nothing
                End If
                m_PersonID = value
            End If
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
    Private _IsActive As Boolean
    <DataMember()>
    Public Overridable Property IsActive As Boolean
        Get
            Return _IsActive
        End Get
        Set(value As Boolean)
            _IsActive = value
        End Set
    End Property

    Private _IsPrimary As Boolean?
    <DataMember()>
    Public Overridable Property IsPrimary As Boolean?
        Get
            Return _IsPrimary
        End Get
        Set(value As Boolean?)
            _IsPrimary = value
        End Set
    End Property
    Private m_Telephones As IList(Of Phone)
    <DataMember()>
    Public Overridable Property Telephones As IList(Of Phone)
        Get
            If m_Telephones Is Nothing Then
                m_Telephones = New List(Of Phone)
            End If
            Return m_Telephones
        End Get
        Set(value As IList(Of Phone))
            ' ToList copies the items into a new list, so later changes to the caller's list do
            ' not reach this one. Only the phone whose ID equals PrimaryTelephoneID gets IsPrimary
            ' set; flags on the other phones stay as they came.
            m_Telephones = value.ToList()
            If m_Telephones IsNot Nothing AndAlso m_Telephones.Count > 0 Then
                Dim primary = m_Telephones.Where(Function(x) (x.ID = PrimaryTelephoneID)).FirstOrDefault()
                If primary IsNot Nothing Then
                    primary.IsPrimary = True
                End If
            End If
        End Set
    End Property

    Private m_Person As Person
    <DataMember()>
    Public Overridable Property Person As Person
        Get
            Return m_Person
        End Get
        Set(value As Person)
            If Not m_Person Is value Then
                Dim previousValue As Person = m_Person
                ' m_Person is assigned before FixupPerson runs, so when FixupPerson sets PersonID
                ' the PersonID setter sees the new Person with a matching ID and keeps it. Setting
                ' Person to Nothing leaves PersonID unchanged.
                m_Person = value
                FixupPerson(previousValue)
            End If
        End Set
    End Property

    Private m_PrimaryTelephone As Phone
    ''' <summary>
    ''' Order 11 makes this member read after the unordered ones. Its setter therefore runs last
    ''' and overwrites PrimaryTelephoneID with the phone's ID. Nothing clears the ID, except
    ''' while deserializing, so a received ID without a phone is kept.
    ''' </summary>
    <DataMember(Order:=11)>
    Public Property PrimaryTelephone As Phone
        Get
            Return m_PrimaryTelephone
        End Get
        Set(value As Phone)
            m_PrimaryTelephone = value
            If (value Is Nothing) Then
                If (Not m_Deserializing) Then
                    m_PrimaryTelephoneID = Nothing
                End If
            Else
                m_PrimaryTelephoneID = value.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only between the OnDeserializing and OnDeserialized callbacks, and not itself
    ''' serialized.
    ''' </summary>
    <NonSerialized()> Private m_Deserializing As Boolean

    <OnDeserializing()>
    Private Sub OnDeserializingPrimaryTelephone(context As StreamingContext)
        m_Deserializing = True
    End Sub

    <OnDeserialized()>
    Private Sub OnDeserializedPrimaryTelephone(context As StreamingContext)
        m_Deserializing = False
    End Sub

    Private m_PrimaryTelephoneID As Integer?
    <DataMember()>
    Public Property PrimaryTelephoneID As Integer?
        Get
            Return m_PrimaryTelephoneID
        End Get
        Set(value As Integer?)
            ' Sets only the ID; PrimaryTelephone is not touched, so the two can differ until
            ' PrimaryTelephone is next set.
            m_PrimaryTelephoneID = value
        End Set
    End Property

    Private Sub FixupPerson(previousValue As Person)
        If Person IsNot Nothing Then
            If Not Object.Equals(PersonID, Person.ID) Then
                PersonID = Person.ID
            End If
        End If
    End Sub

    Public Sub AddTelephoneObject(phone As Phone)
        AddTelephoneObject(phone, False)
    End Sub

    Public Sub AddTelephoneObject(phone As Phone, setPrimary As Boolean)
        ' The phone is appended even if the list already holds it or an equal one.
        m_Telephones.Add(phone)
        If (setPrimary) Then
            ' Old primary flags are cleared before PrimaryTelephone is reassigned, because that
            ' assignment overwrites PrimaryTelephoneID, which the loop uses to find them. Example:
            ' primary ID 5 and a new phone with ID 0: entries with ID 5 lose IsPrimary, then
            ' PrimaryTelephoneID becomes 0.
            If (PrimaryTelephone IsNot Nothing) Then
                PrimaryTelephone.IsPrimary = False
            End If
            For Each entry As Phone In m_Telephones.Where(Function(x) x IsNot phone AndAlso PrimaryTelephoneID.HasValue AndAlso x.ID = PrimaryTelephoneID.Value)
                entry.IsPrimary = False
            Next
            PrimaryTelephone = phone
            phone.IsPrimary = True
        End If
    End Sub

    Public Sub RemoveTelephoneObject(phone As Phone)
        If (phone IsNot Nothing) Then
            Dim match As Phone = Nothing
            ' An entry the list already contains is taken first; otherwise the first entry that
            ' IsValueSameAs calls equal is used. At most one entry is removed per call.
            If (Telephones.Contains(phone)) Then
                match = phone
            Else
                match = Telephones.Where(Function(_Ph) _Ph.IsValueSameAs(phone)).FirstOrDefault()
            End If
            If (match IsNot Nothing) Then
                m_Telephones.Remove(match)
                ' PrimaryTelephone and PrimaryTelephoneID are cleared when the removed entry is
                ' the primary instance or carries the primary ID (a saved one, not 0).
                If (PrimaryTelephone IsNot Nothing AndAlso PrimaryTelephone Is match) OrElse (match.ID <> 0 AndAlso PrimaryTelephoneID.HasValue AndAlso match.ID = PrimaryTelephoneID.Value) Then
                    PrimaryTelephone = Nothing
                End If
            End If
        End If
    End Sub

End Class
