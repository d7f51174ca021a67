Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Partial Public Class VendorPortalAppUser : Inherits ModelBase

    Public Sub New()
    End Sub

    <DataMember()>
    Public Overridable Property AppUserID As Integer
    ''' <summary>
    ''' VendorID and VendorParentID are nullable. PopulateVendorData and the shared lookups take
    ''' their own arguments rather than reading these properties.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorID As Integer?
    <DataMember()>
    Public Overridable Property VendorParentID As Integer?

    Private m_VendorName As String
    <DataMember()>
    Public Property VendorName() As String
        Get
            Return m_VendorName
        End Get
        Set(value As String)
            m_VendorName = value
        End Set
    End Property

    Private m_SnapID As String
    <DataMember()>
    Public Property SNAPID() As String
        Get
            Return m_SnapID
        End Get
        Set(value As String)
            m_SnapID = value
        End Set
    End Property

    Private m_FederalTaxID As String
    <DataMember()>
    Public Property FederalTaxID() As String
        Get
            Return m_FederalTaxID
        End Get
        Set(value As String)
            m_FederalTaxID = value
        End Set
    End Property

    Private m_StateTaxID As String
    <DataMember()>
    Public Property StateTaxID() As String
        Get
            Return m_StateTaxID
        End Get
        Set(value As String)
            m_StateTaxID = value
        End Set
    End Property

    ''' <summary>
    ''' PopulateVendorData sets this from the vendor's CurrentPhysicalAddress or from the parent's
    ''' PhysicalAddress.
    ''' </summary>
    Private m_VendorPhysicalAddress As Address
    <DataMember()>
    Public Property VendorPhysicalAddress() As Address
        Get
            Return m_VendorPhysicalAddress
        End Get
        Set(value As Address)
            m_VendorPhysicalAddress = value
        End Set
    End Property

    Private m_VendorMailingAddress As Address
    <DataMember()>
    Public Property VendorMailingAddress() As Address
        Get
            Return m_VendorMailingAddress
        End Get
        Set(value As Address)
            m_VendorMailingAddress = value
        End Set
    End Property

    Private m_VendorPhone As Phone
    <DataMember()>
    Public Property Phone() As Phone
        Get
            Return m_VendorPhone
        End Get
        Set(value As Phone)
            m_VendorPhone = value
        End Set
    End Property

    Private m_VendorFax As Phone
    <DataMember()>
    Public Property Fax() As Phone
        Get
            Return m_VendorFax
        End Get
        Set(value As Phone)
            m_VendorFax = value
        End Set
    End Property

    Private m_VendorContact As VendorContactPerson
    <DataMember()>
    Public Property ContactInfo() As VendorContactPerson
        Get
            Return m_VendorContact
        End Get
        Set(value As VendorContactPerson)
            m_VendorContact = value
        End Set
    End Property

    ''' <summary>
    ''' PopulateVendorData fills this from the vendor's current authorization status name, or sets
    ''' it to "UnSubmitted" when no positive VendorID is given.
    ''' </summary>
    Private m_VendorStatus As String
    <DataMember()>
    Public Property Status() As String
        Get
            Return m_VendorStatus
        End Get
        Set(value As String)
            m_VendorStatus = value
        End Set
    End Property

    Private m_VendorAuthorization As VendorAuthorization
    <DataMember()>
    Public Property VendorAuthorization() As VendorAuthorization
        Get
            Return m_VendorAuthorization
        End Get
        Set(value As VendorAuthorization)
            m_VendorAuthorization = value
        End Set
    End Property


    ''' <summary>
    ''' Holds the AppUser passed to PopulateVendorData, whose PersonID also selects ContactInfo.
    ''' </summary>
    Private m_LoggedInUser As AppUser
    <DataMember()>
    Public Property LoggedInUser() As AppUser
        Get
            Return m_LoggedInUser
        End Get
        Set(value As AppUser)
            m_LoggedInUser = value
        End Set
    End Property

    Private m_Application As Application
    <DataMember()>
    Public Property Application() As Application
        Get
            Return m_Application
        End Get
        Set(value As Application)
            m_Application = value
        End Set
    End Property

    Private m_IsActive As Boolean
    <DataMember()>
    Public Property IsActive() As Boolean
        Get
            Return m_IsActive
        End Get
        Set(value As Boolean)
            m_IsActive = value
        End Set
    End Property

    Private m_NCIDGuid As String
    <DataMember()>
    Public Property NCIDGuid() As String
        Get
            Return m_NCIDGuid
        End Get
        Set(value As String)
            m_NCIDGuid = value
        End Set
    End Property

    ''' <summary>
    ''' Fills this object's vendor-facing properties from either a vendor or a vendor parent, then
    ''' returns Me so the call can be chained. VendorID takes priority: a parent is looked up only
    ''' when VendorID is Nothing or not positive. Properties of the branch not taken keep their
    ''' values, so for example SNAPID and StateTaxID are never set from a vendor parent.
    ''' </summary>
    Public Function PopulateVendorData(VendorID As Integer?, VendorParentID As Integer?, AppUser As AppUser) As VendorPortalAppUser

        Dim VendorContact As New VendorContactPerson
        Dim Vendor As New Vendor
        Dim VendorParent As New VendorParent

        ' When VendorID is Nothing, the lifted comparison yields Nothing, which If treats as
        ' False. For example, VendorID Nothing with VendorParentID 12 goes to the parent branch,
        ' while both Nothing or both 0 skip both branches and leave the vendor fields unchanged.
        If VendorID > 0 Then
            Vendor = Vendor.GetVendor(VendorID)
            VendorName = Vendor.Name
            SNAPID = Vendor.VendorSNAPId
            FederalTaxID = Vendor.FederalTaxId
            StateTaxID = Vendor.StateTaxId
            VendorPhysicalAddress = Vendor.CurrentPhysicalAddress
            VendorMailingAddress = Vendor.MailingAddress
            ' A missing phone or fax is replaced with an empty Phone, so later readers of Phone
            ' and Fax get an object rather than Nothing.
            Phone = If(Vendor.Phone Is Nothing, New Phone, Vendor.Phone)
            Fax = If(Vendor.FaxNumber Is Nothing, New Phone, Vendor.FaxNumber)
            ' Picks the first contact person whose PersonID matches the logged-in user's. With no
            ' match, FirstOrDefault gives Nothing and ContactInfo becomes Nothing.
            VendorContact = Vendor.VendorContactPersons.Where(Function(contact) contact.PersonID = AppUser.PersonID).FirstOrDefault()
            ContactInfo = VendorContact
        ElseIf VendorParentID > 0 Then
            VendorParent = VendorParent.GetVendorParent(VendorParentID)
            VendorName = VendorParent.Name
            FederalTaxID = VendorParent.FederalTaxId
            VendorPhysicalAddress = VendorParent.PhysicalAddress
            VendorMailingAddress = VendorParent.MailingAddress
            Phone = If(VendorParent.OfficePhone Is Nothing, New Phone, VendorParent.OfficePhone)
            Fax = If(VendorParent.OfficeFax Is Nothing, New Phone, VendorParent.OfficeFax)
            VendorContact = VendorParent.VendorContactPersons.Where(Function(contact) contact.PersonID = AppUser.PersonID).FirstOrDefault()
            ContactInfo = VendorContact
        End If

        LoggedInUser = AppUser

        ' VendorContact starts as a new VendorContactPerson, so when neither branch ran, this
        ' assigns that empty contact to ContactInfo.
        If VendorContact IsNot Nothing Then
            ContactInfo = VendorContact
        End If

        ' Status comes from the vendor's current authorization only on the vendor path. If that
        ' vendor has no current authorization, Status and VendorAuthorization keep their earlier
        ' values. Every other case, including the vendor parent case, sets "UnSubmitted".
        If VendorID > 0 Then
            Dim VendorAuthorize As New VendorAuthorization
            Vendor = Vendor.GetVendor(VendorID)
            VendorAuthorize = Vendor.CurrentVendorAuthorization
            If VendorAuthorize IsNot Nothing Then
                Status = Vendor.CurrentVendorAuthorization.VendorAuthorizationStatus.Name
                VendorAuthorization = Vendor.CurrentVendorAuthorization
            End If
        Else
            Status = "UnSubmitted"
        End If

        Return Me

    End Function
    ''' <summary>
    ''' Returns the login history the data service reports for the vendor or vendor parent. Both IDs
    ''' are forwarded as given, Nothing included.
    ''' </summary>
    Public Shared Function GetVendorPortalLoginHistoryByVendor(VendorID As Integer?, VendorParentID As Integer?) As LoginHistory

        ''Use an interface so the testing framework can mock
        Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return DataService.GetVendorPortalLoginHistoryByVendor(VendorID, VendorParentID)

    End Function

    ''' <summary>
    ''' Returns the data service's list directly, with no filtering here.
    ''' </summary>
    Public Shared Function GetVendorPortalAppUsers(VendorID As Integer?, VendorParentID As Integer?) As List(Of VendorPortalAppUser)

        ''Use an interface so the testing framework can mock
        Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return DataService.GetVendorPortalAppUsers(VendorID, VendorParentID)

    End Function

    ''' <summary>
    ''' The Catch rethrows the same exception, so failures from the factory or the service reach the
    ''' caller. A False result only ever comes from the service itself.
    ''' </summary>
    Public Shared Function SetVendorPortalUserActiveFlag(IsActive As Boolean, AppUserID As Integer) As Boolean

        Dim Result As Boolean = False
        Try
            'Use an interface so the testing framework can mock
            Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()

            Result = DataService.SetVendorPortalUserActiveFlag(IsActive, AppUserID)

        Catch ex As Exception
            Throw
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Has the same shape as SetVendorPortalUserActiveFlag, forwarding the archive flag for the
    ''' given AppUserID. Exceptions propagate to the caller.
    ''' </summary>
    Public Shared Function SetVendorPortalUserArchiveFlag(Archive As Boolean, AppUserID As Integer) As Boolean

        Dim Result As Boolean = False
        Try
            'Use an interface so the testing framework can mock
            Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()

            Result = DataService.SetVendorPortalUserArchiveFlag(Archive, AppUserID)

        Catch ex As Exception
            Throw
        End Try

        Return Result

    End Function


    ''' <summary>
    ''' Counts the current organizational app users.
    ''' </summary>
    Public Shared Function GetCountOfVendorPortalAppUsers(VendorID As Integer?, VendorParentID As Integer?) As Integer

        Dim NumberOfAppUsers As Integer

        'Use an interface so the testing framework can mock
        Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()

        'Get the # of users per organization
        Dim appUsers As List(Of VendorPortalAppUser)
        ' The count is taken from the full user list the service returns, so it matches
        ' GetVendorPortalAppUsers for the same IDs. A Nothing list from the service would throw
        ' NullReferenceException at Count.
        appUsers = DataService.GetVendorPortalAppUsers(VendorID, VendorParentID)

        'NCID User Portal Integration
        NumberOfAppUsers = appUsers.Count

        Return NumberOfAppUsers

    End Function


    ''' <summary>
    ''' Stores a new portal user through the data service. The plain password never reaches the
    ''' service: it goes with the user name to AppUser.HashPassword first, and only the result is
    ''' passed on. GUID and NCIDGuid are forwarded unchanged, and the service's Boolean is returned.
    ''' </summary>
    Public Shared Function AddVendorPortalUser(VendorID As Integer?, VendorParentID As Integer?,
                                               PersonID As Integer, UserName As String, Password As String,
                                               GUID As String, NCIDGuid As String) As Boolean

        Dim Result As Boolean = False


        'Hash the password
        Dim HashedPassword As String = AppUser.HashPassword(UserName, Password)

        ''Use an interface so the testing framework can mock
        Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Result = DataService.AddVendorPortalUser(VendorID, VendorParentID, PersonID, UserName, HashedPassword, GUID, NCIDGuid)

        Return Result

    End Function

    ''' <summary>
    ''' Unlike AddVendorPortalUser, this takes a whole AppUser and hashes nothing here; the data
    ''' service receives the object as given.
    ''' </summary>
    Public Shared Function AddNCIDVendorPortalUser(VendorID As Integer?, VendorParentID As Integer?, AppUser As AppUser) As Boolean

        ''Use an interface so the testing framework can mock
        Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return DataService.AddNCIDVendorPortalUser(VendorID, VendorParentID, AppUser)

    End Function

    ''' <summary>
    ''' Builds an HTML email body for a generated password. Each AppendLine("&lt;br/&gt;") adds a
    ''' break tag plus a newline, and each pair of them leaves a blank line between paragraphs.
    ''' FullName and UserName are inserted by AppendFormat and the password by Append, all exactly
    ''' as given.
    ''' </summary>
    Public Shared Function GetResetPasswordEmailBody(FullName As String, UserName As String, Password As String) As String

        Dim EmailBody As New Text.StringBuilder

        EmailBody.Append("<html><body>")
        EmailBody.AppendFormat("Dear {0},", FullName)
        EmailBody.AppendLine("<br/>")
        EmailBody.AppendLine("<br/>")

        EmailBody.AppendFormat("A new password for the WIC Vendor Portal user account '{0}' was generated. The new password is below. You will be prompted to change your password when you next login.", UserName)
        EmailBody.AppendLine("<br/>")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append(Password)
        EmailBody.AppendLine("<br/>")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("If you did not request a password reset, please contact your local WIC Agency.")
        EmailBody.AppendLine("<br/>")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("Thank you,")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("WIC Administration")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("</body></html>")

        Return EmailBody.ToString()

    End Function

    ''' <summary>
    ''' Uses the same layout as GetResetPasswordEmailBody but, for a new account, lists the user
    ''' name and the password on labelled lines.
    ''' </summary>
    Public Shared Function GetNewUserSetupEmailBody(FullName As String, UserName As String, Password As String) As String

        Dim EmailBody As New Text.StringBuilder

        EmailBody.Append("<html><body>")
        EmailBody.AppendFormat("Dear {0},", FullName)
        EmailBody.AppendLine("<br/>")
        EmailBody.AppendLine("<br/>")

        EmailBody.AppendFormat("A new WIC Vendor Portal user account has been setup for you. Your log in credentials are listed below.  You will be prompted to change your password when you first login.")
        EmailBody.AppendLine("<br/>")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("Username: " & UserName)
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("Password: " & Password)
        EmailBody.AppendLine("<br/>")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("If you did not request a user account, please contact your local WIC Agency.")
        EmailBody.AppendLine("<br/>")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("Thank you,")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("WIC Administration")
        EmailBody.AppendLine("<br/>")
        EmailBody.Append("</body></html>")

        Return EmailBody.ToString()

    End Function


End Class
