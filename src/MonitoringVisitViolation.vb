''' <summary>
''' Records one violation for a monitoring visit. The parameterized constructor copies IDs,
''' description, category and review period from a VendorViolation and its Violation, which must not
''' be Nothing. It sets ctViolationCategoryID from the violation's ctViolationTypeID, marks YesNo
''' True and stamps today's date. Setting NotApplicable True forces YesNo False. Setting YesNo does
''' not clear NotApplicable, so both end up True if YesNo is set afterward. Neither constructor sets
''' Fine, DisqualificationPeriod, SanctionPoints or Comments.
''' </summary>
Public Class MonitoringVisitViolation

    Public Sub New()

    End Sub

    Public Sub New(VendorViolation As VendorViolation, MonitoringVisitID As Integer, VendorID As Integer)
        Me.MonitoringVisitID = MonitoringVisitID
        Me.VendorViolationID = VendorViolation.ID
        Me.ctViolationCategoryID = VendorViolation.Violation.ctViolationTypeID
        Me.Description = VendorViolation.Violation.Description
        Me.Classification = VendorViolation.Violation.Category
        Me.ReviewPeriod = VendorViolation.Violation.ReviewPeriod
        Me.YesNo = True

        Me.VendorID = VendorID
        Me.ViolationID = VendorViolation.Violation.ID
        Me.Date = Now.Date
    End Sub

    Public Property MonitoringVisitID As Integer?
    Public Property VendorViolationID As Integer?
    Public Property VendorID As Integer
    Public Property ctViolationCategoryID As Integer
    Public Property Description As String
    Public Property Classification As String
    Public Property ReviewPeriod As Integer?
    Private m_YesNo As Boolean
    Public Property YesNo As Boolean
        Get
            Return Me.m_YesNo
        End Get
        Set(value As Boolean)
            Me.m_YesNo = value
        End Set
    End Property

    Private m_NotApplicable As Boolean
    Public Property NotApplicable As Boolean
        Get
            Return Me.m_NotApplicable
        End Get
        Set(value As Boolean)
            Me.m_NotApplicable = value
            If value Then
                Me.m_YesNo = False
            End If
        End Set
    End Property
    Public Property ViolationID As Integer
    Public Property [Date] As Date?
    Public Property Fine As Decimal?
    Public Property DisqualificationPeriod As Integer?
    Public Property SanctionPoints As Integer?
    Public Property Comments As String
End Class
