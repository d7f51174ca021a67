' Holds one detail line of a state accounting expense report: an expense amount, an optional
' encumbrance and an optional transaction link, tied to a level-info record. The related LevelInfo
' object is fetched only when first read, and is cached until LevelInfoID changes.
Imports System.Data.Entity
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class StateAccountingExpenseReportDetail
    Inherits ModelBase

#Region "Properties"

    ''' <summary>
    '''   FK to StateAccountingExpenseReport.ID
    ''' </summary>
    <DataMember()>
    Public Property StateAccountingExpenseReportID As Integer

    ''' <summary>
    ''' Backing value for LevelInfoID; the LevelInfo setter also writes it directly.
    ''' </summary>
    Private m_LevelInfoID As Integer
    ''' <summary>
    '''    FK to LevelInfo.ID
    ''' </summary>
    <DataMember()>
    Public Property LevelInfoID As Integer
        Get
            Return m_LevelInfoID
        End Get
        Set(value As Integer)
            ' Only a real change drops the cached LevelInfo. Setting the same ID again keeps the
            ' loaded object and avoids another lookup.
            If m_LevelInfoID <> value Then
                m_LevelInfoID = value
                m_LevelInfo = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    '''   Expense
    ''' </summary>
    <DataMember()>
    Public Property Expense As Decimal

    ''' <summary>
    '''   Encumbrance
    ''' </summary>
    <DataMember()>
    Public Property Encumbrance As Nullable(Of Decimal)

    ''' <summary>
    '''   FK to StateAccountingTransaction.ID
    ''' </summary>
    <DataMember()>
    Public Property StateAccountingTransactionID As Nullable(Of Integer)
#End Region

    Private m_LevelInfo As LevelInfo
    ''' <summary>
    '''   the level info object
    ''' </summary>
    Public Property LevelInfo As LevelInfo
        Get
            ' Fetched only when first read, so a detail that never touches LevelInfo costs no
            ' lookup.
            If m_LevelInfo Is Nothing Then
                m_LevelInfo = Tormevo.Model.LevelInfo.GetLevelInfoByID(LevelInfoID)
            End If
            Return m_LevelInfo
        End Get
        Set(value As LevelInfo)
            ' A null would leave the cache empty while the ID stayed unchanged, so it is rejected.
            If value Is Nothing Then Throw New ArgumentNullException("LevelInfo cannot be null")
            m_LevelInfo = value
            ' Writing the field rather than the property keeps the object just assigned from being
            ' discarded by the LevelInfoID setter.
            m_LevelInfoID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Returns every detail line of one report, as the finance data service gives them.
    ''' </summary>
    Public Shared Function GetByReportID(reportID As Integer) As List(Of StateAccountingExpenseReportDetail)
        Return DataServicesFactory.GetFinanceDataService().GetStateAccountingExpenseReportDetailsByReportID(reportID)
    End Function

End Class
