' Links a report ID to a ctNavModuleID as a serializable data contract, with a list of
' ctReportCategory items exposed as ctNavModules. CopyValuesTo copies ID, both keys and that list
' onto an existing instance, which must not be Nothing.
Imports Tormevo

<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class ReportsToctNavModule
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Properties"

    <Runtime.Serialization.DataMember()> _
    Public Property ReportsID() As Integer
        Get
            Return _ReportsID
        End Get
        Set(ByVal value As Integer)
            _ReportsID = value
        End Set
    End Property
    Private _ReportsID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property ctNavModuleID() As Integer
        Get
            Return _ctNavModuleID
        End Get
        Set(ByVal value As Integer)
            _ctNavModuleID = value
        End Set
    End Property
    Private _ctNavModuleID As Integer

#End Region

#Region "Navigation Properties"

    <Runtime.Serialization.DataMember()> _
    Public Property ctNavModules() As List(Of ctReportCategory)
        Get
            Return Me.m_ctNavModules
        End Get
        Set(ByVal value As List(Of ctReportCategory))
            Me.m_ctNavModules = value
        End Set
    End Property
    ''' <summary>
    ''' Constructed instances start with an empty list; deserialization does not run this
    ''' initializer, so the list then depends on the payload.
    ''' </summary>
    Private m_ctNavModules As List(Of ctReportCategory) = New List(Of ctReportCategory)()
#End Region

#Region "Property copy functions"

    Public Sub CopyValuesTo(ByRef Target As ReportsToctNavModule)

        With Target
            .ID = Me.ID
            .ReportsID = Me.ReportsID
            .ctNavModuleID = Me.ctNavModuleID
            ' Shares the list reference rather than copying items, so adding to Target's list also
            ' changes this one.
            .ctNavModules = Me.ctNavModules
        End With

    End Sub

#End Region

End Class
