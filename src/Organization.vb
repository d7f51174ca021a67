' Models a referral organization with its contact details, addresses, contact person, opening
' hours and a referral type resolved from configuration. Each related record is held both as an ID
' and as an object. Only the referral type keeps the two in step itself; the others are filled by
' the static getters or by the save method. Saving sends the whole organization to the care plan
' data service and copies back the related records, their IDs and the organization's own ID from
' the result.
Imports Tormevo.Common.Logging
Imports System.Runtime.Serialization

<DataContract()>
Public Class Organization
    Inherits ModelBase
#Region "Contract Properties"

    <DataMember()>
    Property ReferralTypeID As Integer

    <DataMember()>
    Property PhysicalAddressID As Integer

    <DataMember()>
    Property MailingAddressID As Nullable(Of Integer)

    <DataMember()>
    Property ContactPersonID As Nullable(Of Integer)

    <DataMember()>
    Property TelephoneNumber As String

    <DataMember()>
    Property WebsiteURL As String

    <DataMember()>
    Property Comments As String

    <DataMember()>
    Property Name As String

    <DataMember()>
    Property IsActive As Boolean

    <DataMember()>
    Property Miles As Double
#End Region

    <DataMember()>
    Public Property ReferralType As Lookup.ReferralType
        Get
            ' Single throws unless exactly one configured referral type has this ID; an ID of 0
            ' returns Nothing without a lookup.
            If (m_ReferralType Is Nothing AndAlso ReferralTypeID <> 0) Then
                m_ReferralType = Configuration.Current.ReferralType.Where(Function(_Item) _Item.ID = ReferralTypeID).Single()
            End If
            Return m_ReferralType
        End Get
        Set(value As Lookup.ReferralType)
            m_ReferralType = value
            If (value Is Nothing) Then
                ' Nothing converts to 0 for an Integer, so the getter then treats the type as
                ' unset.
                ReferralTypeID = Nothing
            Else
                ReferralTypeID = value.ID
            End If
        End Set
    End Property
    Private m_ReferralType As Lookup.ReferralType

    ''' <summary>
    ''' Setting this does not change ContactPersonID; the two are brought together only by the save
    ''' method.
    ''' </summary>
    <DataMember()>
    Public Property ContactPerson As Person
        Get
            Return m_ContactPerson
        End Get
        Set(value As Person)
            m_ContactPerson = value
        End Set
    End Property
    Private m_ContactPerson As Person

    ''' <summary>
    ''' Likewise independent of PhysicalAddressID until a save copies both back.
    ''' </summary>
    <DataMember()>
    Public Property PhysicalAddress As Address
        Get
            Return m_PhysicalAddress
        End Get
        Set(value As Address)
            m_PhysicalAddress = value
        End Set
    End Property
    Private m_PhysicalAddress As Address

    <DataMember()>
    Public Property MailingAddress As Address
        Get
            Return m_MailingAddress
        End Get
        Set(value As Address)
            m_MailingAddress = value
        End Set
    End Property
    Private m_MailingAddress As Address

    <DataMember()>
    Public Property HoursOfOperations As List(Of HoursOfOperation)
        Get
            Return m_HoursOfOperations
        End Get
        Set(value As List(Of HoursOfOperation))
            m_HoursOfOperations = value
        End Set
    End Property
    ''' <summary>
    ''' Starts empty, so reading the hours of a new organization never yields Nothing.
    ''' </summary>
    Private m_HoursOfOperations As New List(Of HoursOfOperation)

    Public Shared Function GetOrganization(OrganizationID As Integer) As Organization
        Return DataServicesFactory.GetCarePlanDataService().GetOrganization(OrganizationID)
    End Function

    Public Shared Function GetAddressByID(PhysicalAddressID As Integer) As Address
        Return DataServicesFactory.GetCarePlanDataService().GetAddressByID(PhysicalAddressID)
    End Function

    Public Shared Function GetContactPerson(ContactPersonID As Integer) As Person
        Return DataServicesFactory.GetCarePlanDataService().GetContactPerson(ContactPersonID)
    End Function

    Public Shared Function GetAllOrganizations() As List(Of Organization)
        Return DataServicesFactory.GetCarePlanDataService().GetAllOrganizations()
    End Function

    Public Shared Function GetOrganizationHoursOfOperation(_OrganizationID As Integer) As List(Of HoursOfOperation)
        Return DataServicesFactory.GetCarePlanDataService().GetOrganizationHoursOfOperation(_OrganizationID)
    End Function

#Region "Public Function SaveReferralOrganization"

    Public Function SaveOrUpdateReferralOrganization(ByRef OrganizationObj As Organization) As Boolean
        Try
            Dim ObjOrganization As New Organization
            ' The object sent to the data service is this very instance.
            ObjOrganization = Me

            ObjOrganization = DataServicesFactory.GetCarePlanDataService().SaveOrUpdateReferralOrganization(ObjOrganization)
            ' Takes the nested records, their IDs, the hours and the organization ID from the
            ' returned object, so this instance matches what the data service returned.
            m_PhysicalAddress = ObjOrganization.PhysicalAddress
            m_MailingAddress = ObjOrganization.MailingAddress
            m_ContactPerson = ObjOrganization.ContactPerson
            PhysicalAddressID = ObjOrganization.PhysicalAddressID
            MailingAddressID = ObjOrganization.MailingAddressID
            ContactPersonID = ObjOrganization.ContactPersonID
            m_HoursOfOperations = ObjOrganization.HoursOfOperations
            ID = ObjOrganization.ID
            Return True
        Catch ex As Exception
            ' Any exception is swallowed and reported only as False. This instance is left as it
            ' was, because every failure point comes before the first field is copied back.
            Return False
        End Try
    End Function
#End Region

End Class
