' Serves as the abstract base for alerts: title, text, a required start date, an optional end
' date, and active and dismissed flags. It also has two optional links, to an alert template and
' to a system alert. Each link is stored as a nullable ID plus a cached object. The getter fills
' the cache from the current configuration's lists on first read, and the setter writes the ID
' from the object it is given. Derived classes add whatever the alert is attached to.
Imports Tormevo.Model.Lookup
Imports Tormevo.Utilities

Public MustInherit Class Alert
    Inherits ModelBase

    Private m_AlertTemplateID As Integer?
    Private m_SystemAlertID As Integer?
    Private m_Title As String
    Private m_Text As String
    Private m_StartDate As Date
    Private m_EndDate As Date?
    Private m_IsActive As Boolean
    Private m_IsDismissed As Boolean
    Private m_AlertTemplate As AlertTemplate
    Private m_SystemAlert As Lookup.SystemAlert

    ''' <summary>
    ''' Protected, so instances come only from derived classes.
    ''' </summary>
    Protected Sub New()
    End Sub
#Region "Properties"

    Public Property AlertTemplateID As Integer?
        Get
            Return m_AlertTemplateID
        End Get
        Set(value As Integer?)
            m_AlertTemplateID = value
        End Set
    End Property
    Public Property SystemAlertID As Integer?
        Get
            Return m_SystemAlertID
        End Get
        Set(value As Integer?)
            m_SystemAlertID = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return m_Title
        End Get
        Set(ByVal value As String)
            m_Title = value
        End Set
    End Property

    Public Property Text As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    Public Property StartDate As Date
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As Date)
            m_StartDate = value
        End Set
    End Property

    Public Property EndDate As Date?
        Get
            Return m_EndDate
        End Get
        Set(ByVal value As Date?)
            m_EndDate = value
        End Set
    End Property

    Public Property IsActive As System.Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal value As System.Boolean)
            m_IsActive = value
        End Set
    End Property

    Public Property IsDismissed As System.Boolean
        Get
            Return m_IsDismissed
        End Get
        Set(ByVal value As System.Boolean)
            m_IsDismissed = value
        End Set
    End Property

    Public Property AlertTemplate As AlertTemplate
        Get
            ' An ID of zero is handled like a missing ID, so the getter returns the cached field,
            ' which may be Nothing. The configuration is read only while nothing is cached. Single
            ' throws unless exactly one template has the ID.
            If (AlertTemplateID.HasValue AndAlso (AlertTemplateID.Value <> 0) AndAlso (m_AlertTemplate Is Nothing)) Then
                m_AlertTemplate = Tormevo.Model.Configuration.Current.AlertTemplates.Single(Function(x) x.ID = AlertTemplateID.Value)
            End If
            Return m_AlertTemplate
        End Get
        Set(ByVal value As AlertTemplate)
            m_AlertTemplate = value
            ' The setter writes through the AlertTemplateID property, not the field. Nothing
            ' clears the ID; a template with ID 7 sets it to 7, so the getter and the ID stay
            ' consistent.
            AlertTemplateID = If(m_AlertTemplate Is Nothing, New Integer?(), m_AlertTemplate.ID)
        End Set
    End Property

    Public Property SystemAlert As Lookup.SystemAlert
        Get
            ' Same rule as the template link: the configuration's system alerts are read once,
            ' only for a nonzero ID with nothing cached, and Single throws unless exactly one
            ' matches.
            If (SystemAlertID.HasValue AndAlso (SystemAlertID.Value <> 0) AndAlso (m_SystemAlert Is Nothing)) Then
                m_SystemAlert = Tormevo.Model.Configuration.Current.SystemAlerts.Single(Function(x) x.ID = SystemAlertID.Value)
            End If
            Return m_SystemAlert
        End Get
        Set(ByVal value As Lookup.SystemAlert)
            m_SystemAlert = value
            ' Clearing the object clears SystemAlertID too, so a later read cannot reload the old
            ' alert.
            SystemAlertID = If(m_SystemAlert Is Nothing, New Integer?(), m_SystemAlert.ID)
        End Set
    End Property

#End Region
End Class
