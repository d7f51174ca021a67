''' <summary>
''' Holds the filter, paging and sort values for a customer service issue search as public
''' auto-properties, with no logic of its own. Nullable Integer and Date properties can stay
''' Nothing, so "not set" is kept apart from a real zero ID or a date, and the paired start and end
''' dates each bound one date range. The Boolean flags default to False, the strings and the three
''' lists of local agency IDs default to Nothing, and StartRecord and RecordsPerPage default to 0
''' until a caller sets them. Any meaning given to these combinations comes from whatever code reads
''' the object.
''' </summary>
Public Class CustomerServiceIssueSearchCriteria
    Public Property IssueID As Integer?
    Public Property StateID As Integer?
    Public Property LocalAgencyID As Integer?
    Public Property ClinicID As Integer?

    Public Property IssueCreationStartDate As Date?
    Public Property IssueCreationEndDate As Date?
    Public Property IncidentStartDate As Date?
    Public Property IncidentEndDate As Date?
    Public Property TargetResolutionStartDate As Date?
    Public Property TargetResolutionEndDate As Date?
    Public Property ResolutionDate As Date?
    Public Property ResolutionReasonID As Integer?
    Public Property IssueTypeID As Integer?
    Public Property IssueStatusID As Integer?
    Public Property AssignedToRoleID As Integer?

    Public Property ReportedByFamilyID As Integer?
    Public Property ReportedbyVendorID As Integer?
    Public Property ReportedByWICStaffID As Integer?
    Public Property ReportedByOther As String
    Public Property ReportedByAnonymouse As Boolean

    Public Property ReportedAboutFamilyID As Integer?
    Public Property ReportedAboutVendorID As Integer?
    Public Property ReportedAboutWICStaffID As Integer?
    Public Property ReportedAboutOther As String
    Public Property ReportedAboutPolicyAndProcedure As String
    Public Property ReportedAboutStateID As Integer?
    Public Property ReportedAboutLocalAgencyID As Integer?
    Public Property ReportedAboutClinicID As Integer?

    Public Property IsReportedByFamily As Boolean
    Public Property IsReportedByVendor As Boolean
    Public Property IsReportedByWICStaff As Boolean
    Public Property IsReportedByOther As Boolean

    Public Property IsReportedAboutFamily As Boolean
    Public Property IsReportedAboutVendor As Boolean
    Public Property IsReportedAboutWICStaff As Boolean
    Public Property IsReportedAboutOther As Boolean
    Public Property IsReportedAboutPolicyAndProcedure As Boolean
    Public Property IsReportedAboutLocation As Boolean
    Public Property IsReportedAboutClinic As Boolean
    Public Property IsReportedAboutLocalAgency As Boolean
    Public Property IsReportedAboutStateAgency As Boolean

    Public Property IsAssignedToStateOffice As Boolean
    Public Property IsAssignedToLocalAgency As Boolean
    Public Property IsAssignedToClinic As Boolean

    Public Property ShowConfidentialIssues As Boolean

    Public Property AssignedToLocalAgencyIDs As List(Of Integer)
    Public Property ReportedByLocalAgencyIDs As List(Of Integer)
    Public Property ReportedAboutLocalAgencyIDs As List(Of Integer)

    Public Property StartRecord As Integer
    Public Property RecordsPerPage As Integer
    Public Property Sort As String
End Class
