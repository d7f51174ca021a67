' Flat, serializable search row that puts vendor, investigation, compliance buy, mock participant,
' food instrument, EBT transaction, food category, subcategory, UPC and receipt values side by
' side in one object. It has no behaviour of its own. Every value-type field is Nullable and
' strings can be Nothing, so a row can leave out any part that has no data. Amounts and quantities
' here are Double, while the linked entity classes hold the same figures as Decimal.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ComplianceBuySearchResult
    Inherits ModelBase


    'Properties.
    <DataMember()>
    Public Property VendorID() As Nullable(Of Integer)
    ''' <summary>
    ''' Vendor appears both as a numeric key and as text for display; the same key-plus-text pairing
    ''' repeats for investigation, reason, investigator, participant, category, subcategory and UPC.
    ''' </summary>
    <DataMember()>
    Public Property VendorWicID() As String
    <DataMember()>
    Public Property VendorName() As String
    <DataMember()>
    Public Property InvestigationID() As Nullable(Of Integer)
    <DataMember()>
    Public Property InvestigationNumber() As String
    <DataMember()>
    Public Property NonAnalysisOpenInvestigationReasonID() As Nullable(Of Integer)
    <DataMember()>
    Public Property NonAnalysisOpenInvestigationReason() As String
    <DataMember()>
    Public Property ComplianceBuyID() As Nullable(Of Integer)
    <DataMember()>
    Public Property PurchaseDate() As Nullable(Of Date)
    ''' <summary>
    ''' The investigator is carried as two independent nullable keys that nothing here relates to
    ''' each other; PrintedByID and PrintedByPersonID below follow the same pattern.
    ''' </summary>
    <DataMember()>
    Public Property InvestigatedByID() As Nullable(Of Integer)
    <DataMember()>
    Public Property InvestigatedByPersonID() As Nullable(Of Integer)
    <DataMember()>
    Public Property InvestigatedByName() As String
    <DataMember()>
    Public Property MockParticipantID() As Nullable(Of Integer)
    <DataMember()>
    Public Property FamilyWicID() As String
    <DataMember()>
    Public Property CardNumber() As String
    <DataMember()>
    Public Property MockParticipantName() As String
    <DataMember()>
    Public Property FoodInstrumentID() As Nullable(Of Integer)
    <DataMember()>
    Public Property EBTRedemptionTransactionID() As Nullable(Of Integer)
    <DataMember()>
    Public Property EBTUniqueTransactionID() As String
    ''' <summary>
    ''' Decimal, like the non-nullable SerialNumber in the overpayment classes, but nullable so a
    ''' row without a food instrument still fits.
    ''' </summary>
    <DataMember()>
    Public Property SerialNumber() As Nullable(Of Decimal)
    <DataMember()>
    Public Property PrintName() As String
    <DataMember()>
    Public Property FirstUseDate() As Nullable(Of Date)
    <DataMember()>
    Public Property LastUseDate() As Nullable(Of Date)
    <DataMember()>
    Public Property PrintedByID() As Nullable(Of Integer)
    <DataMember()>
    Public Property PrintedByPersonID() As Nullable(Of Integer)

    <DataMember()>
    Public Property PrintedBy() As String
    ''' <summary>
    ''' Double here, whereas FoodInstrumentOverpayment holds PaidAmount as Decimal, so converting
    ''' between them may change the last digits of a value.
    ''' </summary>
    <DataMember()>
    Public Property PaidAmount() As Nullable(Of Double)
    <DataMember()>
    Public Property PaidQuantity() As Nullable(Of Double)
    <DataMember()>
    Public Property PaidDate() As Nullable(Of Date)
    <DataMember()>
    Public Property FoodCategoryID() As Nullable(Of Integer)
    <DataMember()>
    Public Property FoodCategoryCode() As String
    <DataMember()>
    Public Property FoodCategoryDescription() As String


    <DataMember()>
    Public Property FoodSubCategoryID() As Nullable(Of Integer)
    <DataMember()>
    Public Property FoodSubCategoryCode() As String
    <DataMember()>
    Public Property FoodSubCategoryDescription() As String
    <DataMember()>
    Public Property UnitOfMeasure() As String
    <DataMember()>
    Public Property UpcID() As Nullable(Of Integer)
    <DataMember()>
    Public Property UpcCode() As String
    <DataMember()>
    Public Property UpcDescription() As String
    ''' <summary>
    ''' Nullable Double, while ComplianceBuyEBTRedemptionTransaction keeps ReceiptTotalAmount as
    ''' nullable Decimal.
    ''' </summary>
    <DataMember()>
    Public Property ReceiptTotalAmount() As Nullable(Of Double)
    <DataMember()>
    Public Property FoodInstrumentDetailID() As Nullable(Of Integer)
    <DataMember()>
    Public Property EBTRedemptionTransactionDetailID() As Nullable(Of Integer)
    ''' <summary>
    ''' ItemCost and ReceiptQuantity mirror the fields of
    ''' ComplianceBuyEBTRedemptionTransactionDetail, but as nullable Double where the detail uses
    ''' non-nullable Decimal.
    ''' </summary>
    <DataMember()>
    Public Property ItemCost() As Nullable(Of Double)
    <DataMember()>
    Public Property ReceiptQuantity() As Nullable(Of Double)


End Class
