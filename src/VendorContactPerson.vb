' Data contract for a vendor's contact person, linking a Person and a Phone both by object and by
' ID. Setting Person or Phone copies its ID into PersonID or PhoneID. Setting an ID that differs
' from the loaded object's ID drops that object. These fixups touch no collection on the related
' object, and clearing a navigation property leaves its ID unchanged. ClearModelFields drops both
' objects and zeroes the IDs only when the record is treated as new. IsNew and TempIDForNew lack
' DataMember, so the data contract serializer skips them.
Imports System.Runtime.Serialization

<DataContract>
Public Class VendorContactPerson
    Inherits ModelBase

    <DataMember()>
    Public Overridable Property VendorID As Nullable(Of Integer)

    <DataMember()>
    Public Overridable Property VendorParentID As Nullable(Of Integer)


    <DataMember()>
    Public Overridable Property PersonID As Integer
        Get
            Return m_PersonID
        End Get
        Set(value As Integer)
            ' Example: Person.ID is 12 and PersonID is set to 15, so Person becomes Nothing and
            ' PersonID becomes 15; setting 12 again while it is 12 changes nothing.
            If Not Object.Equals(m_PersonID, value) Then
                If Person IsNot Nothing AndAlso Not Object.Equals(Person.ID, value) Then
                    Person = Nothing
                End If
                m_PersonID = value
            End If
        End Set
    End Property
    Private m_PersonID As Integer


    <DataMember()>
    Public Overridable Property PhoneID As Integer
        Get
            Return m_PhoneID
        End Get
        Set(value As Integer)
            ' Same rule as PersonID: a loaded Phone whose ID differs from the new PhoneID is
            ' dropped.
            If Not Object.Equals(m_PhoneID, value) Then
                If Phone IsNot Nothing AndAlso Not Object.Equals(Phone.ID, value) Then
                    Phone = Nothing
                End If
                m_PhoneID = value
            End If
        End Set
    End Property
    Private m_PhoneID As Integer


    <DataMember()>
    Public Overridable Property Title As String


    <DataMember()>
    Public Overridable Property IsPrimary As Nullable(Of Boolean)

    Public Overridable Property IsNew As Boolean
        Get
            Return m_isNew
        End Get
        Set(value As Boolean)
            m_isNew = value
        End Set
    End Property
    Private m_isNew As Boolean

    Public Overridable Property TempIDForNew As String
        Get
            Return m_tempIDForNew
        End Get
        Set(value As String)
            m_tempIDForNew = value
        End Set
    End Property
    Private m_tempIDForNew As String


    <DataMember()>
    Public Overridable Property Person As Person
        Get
            Return m_Person
        End Get
        Set(value As Person)

            ' Reference check: assigning the same Person again skips the fixup.
            If m_Person IsNot value Then
                Dim previousValue = m_Person
                m_Person = value
                FixupPerson(previousValue)

            End If

        End Set
    End Property
    Private m_Person As Person

    <DataMember()>
    Public Overridable Property Phone As Phone
        Get
            Return m_Phone
        End Get
        Set(value As Phone)

            If m_Phone IsNot value Then
                Dim previousValue = m_Phone
                m_Phone = value
                FixupPhone(previousValue)
            End If

        End Set
    End Property
    Private m_Phone As Phone

    Private Sub FixupPerson(ByVal previousValue As Person)
        If Me.Person IsNot Nothing Then
            ' Goes through the PersonID setter; because the IDs now match, that setter keeps
            ' Person.
            If Not Object.Equals(PersonID, Person.ID) Then
                PersonID = Person.ID
            End If
        End If
    End Sub

    Private Sub FixupPhone(ByVal previousValue As Phone)

        If Me.Phone IsNot Nothing Then
            ' Goes through the PhoneID setter, which keeps Phone because the IDs match.
            If Not Object.Equals(PhoneID, Phone.ID) Then
                PhoneID = Phone.ID
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the base reset first. With TreatAsNew (the default) the keys go back to 0; with False
    ''' they keep pointing at the same person and phone.
    ''' </summary>
    Public Overrides Sub ClearModelFields(Optional TreatAsNew As Boolean = True)

        MyBase.ClearModelFields(TreatAsNew)

        If TreatAsNew Then
            m_PersonID = 0
            m_PhoneID = 0
        End If

        ' Writes the fields directly, bypassing the setters and their fixups, so the IDs above
        ' stay as set.
        m_Person = Nothing
        m_Phone = Nothing

    End Sub

    ''' <summary>
    ''' Returns whatever the data service loads for the ID; the instance created first is replaced
    ''' by that result.
    ''' </summary>
    Public Shared Function GetVendorContactPerson(VendorContactPersonID As Integer) As VendorContactPerson
        Dim _vendorContactPerson = New VendorContactPerson

        _vendorContactPerson = DataServicesFactory.GetVendorDataservice.GetVendorContactPerson(VendorContactPersonID)

        Return _vendorContactPerson
    End Function

    ''' <summary>
    ''' Reads no instance state; the lookup depends only on PersonID.
    ''' </summary>
    Public Function GetVendorContactPersonByPerson(PersonID As Integer) As VendorContactPerson
        Return DataServicesFactory.GetVendorDataservice.GetVendorContactPersonByPerson(PersonID)
    End Function

End Class
