' Client-side model of one contact person for an outreach organization or site, serialized as a
' data contract. The Person and Phone navigation properties and the PersonID and PhoneID keys are
' kept consistent in both directions. Assigning an object copies its ID into the key, and
' assigning a different key drops an object whose ID no longer matches. A shared function loads
' one record by ID through the inventory data service.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Partial Public Class OutreachOrganizationContactPerson
    Inherits ModelBase

    ''' <summary>
    ''' Adds DataMember to ID, and both get and set pass straight to ModelBase.ID.
    ''' </summary>
    <DataMember()>
    Public Overrides Property ID As Integer
        Get
            Return MyBase.ID
        End Get
        Set(value As Integer)
            MyBase.ID = value
        End Set
    End Property

    <DataMember()>
    Public Overridable Property OutreachOrganizationID As Integer?
    <DataMember()>
    Public Overridable Property OutreachOrganizationSiteID As Integer?

    Private _personID As Integer
    <DataMember()>
    Public Overridable Property PersonID As Integer
        Get
            Return _personID
        End Get
        Set(value As Integer)
            ' Example: with Person.ID at 7, setting PersonID to 9 sets Person to Nothing, while
            ' setting it to 7 keeps Person. Clearing Person runs FixupPerson, which does nothing
            ' when Person is Nothing, so the two setters do not loop.
            If Not Object.Equals(_personID, value) Then
                If Me.Person IsNot Nothing AndAlso Not Object.Equals(Me.Person.ID, value) Then
                    Me.Person = Nothing
                End If
                _personID = value
            End If
        End Set
    End Property

    Private _phoneID As Integer
    <DataMember()>
    Public Overridable Property PhoneID As Integer
        Get
            Return _phoneID
        End Get
        Set(value As Integer)
            ' Same rule as PersonID, applied to Phone and PhoneID.
            If Not Object.Equals(_phoneID, value) Then
                If Me.Phone IsNot Nothing AndAlso Not Object.Equals(Me.Phone.ID, value) Then
                    Me.Phone = Nothing
                End If
                _phoneID = value
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property Title As String

    <DataMember()>
    Public Overridable Property IsPrimary As Boolean?

    Private _person As Person
    <DataMember()>
    Public Overridable Property Person As Person
        Get
            Return _person
        End Get
        Set(value As Person)
            If Not Object.ReferenceEquals(_person, value) Then
                Dim previousValue = _person
                _person = value
                FixupPerson(previousValue)
            End If
        End Set
    End Property

    Private _phone As Phone
    <DataMember()>
    Public Overridable Property Phone As Phone
        Get
            Return _phone
        End Get
        Set(value As Phone)
            If Not Object.ReferenceEquals(_phone, value) Then
                Dim previousValue = _phone
                _phone = value
                FixupPhone(previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' There is no branch for Nothing, so clearing Person leaves PersonID as it was.
    ''' </summary>
    Private Sub FixupPerson(previousValue As Person)

        If Person IsNot Nothing Then
            If Not Object.Equals(PersonID, Person.ID) Then
                ' Goes through the PersonID setter. Its ID check matches Person.ID, so Person is
                ' kept.
                PersonID = Person.ID
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors FixupPerson: clearing Phone leaves PhoneID unchanged.
    ''' </summary>
    Private Sub FixupPhone(previousValue As Phone)

        If Phone IsNot Nothing Then
            If Not Object.Equals(PhoneID, Phone.ID) Then
                PhoneID = Phone.ID
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shared lookup that returns whatever the service returns for the ID.
    ''' </summary>
    Public Shared Function GetOutreachOrganizationContactPerson(ByVal OutreachOrganizationContactPersonID As Integer) As OutreachOrganizationContactPerson
        Dim ServiceClient = DataServicesFactory.GetInventoryDataservice()
        Dim OutreachOrganizationContactPerson As OutreachOrganizationContactPerson
        OutreachOrganizationContactPerson = ServiceClient.GetOutreachOrganizationContactPerson(OutreachOrganizationContactPersonID)
        Return OutreachOrganizationContactPerson
    End Function
End Class
