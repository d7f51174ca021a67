' Data-contract object that carries the criteria for a compliance buy search: lists of local
' agency, vendor and mock participant IDs, a redemption date range, and switches for which food
' instruments and EBT redemption transactions to include or exclude. Every property is a
' DataMember, so all of them travel when serialized.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ComplianceBuySearchFilter

#Region "Properties"

  <DataMember()>
  Public Property LocalAgencyIDs As List(Of Integer)
  <DataMember()>
  Public Property VendorIDs As List(Of Integer)
  <DataMember()>
  Public Property MockParticipantIDs As List(Of Integer)
  <DataMember()>
  Public Property RedeemedStartDate As Date?
  <DataMember()>
  Public Property RedeemedEndDate As Date?
  ''' <summary>
  ''' Boolean? switches have three states (Nothing, True, False), so a criterion can be left unset
  ''' rather than forced to False.
  ''' </summary>
  <DataMember()>
  Public Property IncludeFoodInstruments As Boolean?
  <DataMember()>
  Public Property IncludeFoodInstrumentDetails As Boolean?
  <DataMember()>
  Public Property ExcludeFoodInstrumentIDs As List(Of Integer)
  <DataMember()>
  Public Property IncludeEBTRedemptionTransactions As Boolean?
  <DataMember()>
  Public Property IncludeEBTRedemptionTransactionDetails As Boolean?
  <DataMember()>
  Public Property ExcludeEBTRedemptionTransactionIDs As List(Of Integer)
  <DataMember()>
  Public Property IncludeRedeemed As Boolean?
  <DataMember()>
  Public Property IncludeNotRedeemed As Boolean?
  <DataMember()>
  Public Property ExcludeItemsAssignedToComplianceBuys As Boolean?

#End Region

End Class
