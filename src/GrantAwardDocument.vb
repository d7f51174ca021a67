' Holds a serializable grant award document with an amendment number, dates, the award amount,
' per-person and participation figures, and an appropriation link. Source labels where the record
' came from, based on IsManuallyEntered. A shared function returns a Decimal computed by the
' finance data service for a set of grants.
Imports System.Runtime.Serialization
Imports Tormevo.Utilities
<DataContractAttribute()>
Public Class GrantAwardDocument
    Inherits ModelBase

    <DataMember()>
    Public Property GrantID As Integer

    <DataMember()>
    Public Property AmendmentNumber As Integer?

    <DataMember()>
    Public Property EffectiveDate As Date?

    <DataMember()>
    Public Property ReceivedDate As Date?

    <DataMember()>
    Public Property GrantAwardAmount As Decimal

    <DataMember()>
    Public Property AdministrativeGrantPerPerson As Decimal?

    <DataMember()>
    Public Property ProjectedAverageParticipation As Integer?

    <DataMember()>
    Public Property NSABreastfeedingTarget As Decimal?

    <DataMember()>
    Public Property AppropriationID As Integer?

    <DataMember()>
    Public Property AppropriationTitle As String
    <DataMember()>
    Public Property IsEstimate As Boolean

    ''' <summary>
    ''' Initialised to True, so a document built in code counts as user entered until the flag is
    ''' cleared.
    ''' </summary>
    <DataMember()>
    Public Property IsManuallyEntered As Boolean = True

    ''' <summary>
    ''' Derived and not a data member: True gives "User" and False gives the other label.
    ''' </summary>
    Public ReadOnly Property Source As String
        Get
            Return If(Me.IsManuallyEntered, "User", "FMMI") 'FMMI or User
        End Get

    End Property

    Private m_GrantAwardAmountChange As Decimal
    ''' <summary>
    ''' Not marked DataMember, so this value is left out of the data contract.
    ''' </summary>
    Public Property GrantAwardAmountChange As Decimal
        Get
            Return m_GrantAwardAmountChange
        End Get
        Set(value As Decimal)
            m_GrantAwardAmountChange = value
        End Set
    End Property

    ''' <summary>
    ''' Returns one Decimal from the finance data service for the given grant IDs and received date,
    ''' not a list of documents.
    ''' </summary>
    Public Shared Function GetGrantAwardDocumentsByGrants(ByVal GrantID As List(Of Integer), ByVal Receiveddate As Date) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetGrantAwardDocumentsByGrants(GrantID, Receiveddate)
    End Function

End Class
