Imports System.Runtime.Serialization

''' <summary>
''' One report produced for an inventory audit, linked to that audit only through
''' InventoryAuditID.
''' </summary>
<DataContract()>
Public Class InventoryAuditReport
    Inherits ModelBase

#Region "Construction"

    ''' <summary>
    ''' A new report has InventoryAuditID 0 and ReportName, ReportPath and CommentThreadID all
    ''' Nothing until they are set.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#Region "Properties"

    ''' <summary> The inventory audit to which this report applies.</summary>
    <DataMember>
    Public Property InventoryAuditID() As Integer
        Get
            Return m_InventoryAuditID
        End Get
        Set(value As Integer)
            m_InventoryAuditID = value
        End Set
    End Property
    Private m_InventoryAuditID As Integer

    ''' <summary> The name of this report.</summary>
    <DataMember>
    Public Property ReportName() As String
        Get
            Return m_ReportName
        End Get
        Set(value As String)
            m_ReportName = value
        End Set
    End Property
    Private m_ReportName As String

    ''' <summary> The path to this report.</summary>
    <DataMember>
    Public Property ReportPath() As String
        Get
            Return m_ReportPath
        End Get
        Set(value As String)
            m_ReportPath = value
        End Set
    End Property
    Private m_ReportPath As String

    ''' <summary> The base thread on which a stream of comments will be attached</summary>
    <DataMember>
    Public Property CommentThreadID() As Integer?
        Get
            Return m_CommentThreadID
        End Get
        Set(value As Integer?)
            m_CommentThreadID = value
        End Set
    End Property
    Private m_CommentThreadID As Integer?

#End Region

End Class
