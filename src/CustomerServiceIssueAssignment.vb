''' <summary>
''' Holds the optional state agency, local agency, clinic and application role scope of a customer
''' service issue assignment. It forwards saves and lookups to the vendor and security data
''' services.
''' </summary>
Public Class CustomerServiceIssueAssignment
    Inherits ModelBase


#Region "Public Properties"
    Public Overridable Property StateAgencyID As Integer?
    Public Overridable Property LocalAgencyID As Integer?
    Public Overridable Property ClinicID As Integer?
    Public Overridable Property AppRoleID As Integer?

#End Region


    Public Shared Function InsertOrUpdateCustomerServiceIssueAssignment(_CustomerServiceIssueAssignment As CustomerServiceIssueAssignment) As CustomerServiceIssueAssignment
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateCustomerServiceIssueAssignment(_CustomerServiceIssueAssignment)
    End Function

    ''' <summary>
    ''' An instance method that reads no field, so any assignment object can fetch an issue by its
    ''' ID.
    ''' </summary>
    Function GetCustomerServiceIssueByID(ByVal IssueID As Integer) As CustomerServiceIssue
        Return DataServicesFactory.GetVendorDataservice().GetCustomerServiceIssue(IssueID)

    End Function

    ''' <summary>
    ''' Uses the security data service, unlike the other calls here, which go to the vendor data
    ''' service.
    ''' </summary>
    Public Shared Function GetPersonByID(UserID As Integer) As AppUser
        Return DataServicesFactory.GetSecurityDataservice.GetUser(UserID)
    End Function

End Class
