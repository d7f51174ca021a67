Imports System.Runtime.Serialization

''' <summary>
''' Input handed to both SaveBackSpend and SaveForwardSpend; only ScannedDocuments carries
''' DataMember.
''' </summary>
<Serializable()>
Public Class SpendForwardOrBackSpendHelperClass
    Inherits ModelBase

    ''' <summary>
    ''' Decimal keeps these conversion amounts exact in base ten, so sums do not drift as they would
    ''' with Double.
    ''' </summary>
    Public Property NSAActualConversion As Decimal

    Public Property MISActualConversion As Decimal

    Public Property TotalConversion As Decimal

    Public Property FiscalYear As FiscalYear

    Public Property ExpenseRevenuecategoryID As Integer

    Public Property IsBackSpend As Boolean

    Public Property CommentThreadID As Integer

    Public Property ReportonFNS As Boolean

    Public Property StateAgencyID As Integer

    Public Property totalBackSpendAmount As Decimal

    Public Property ConversionByAppUserID As Integer

    Public Property FundID As Integer

    ''' <summary>
    ''' Because the class is Serializable, field-based serialization still writes every
    ''' auto-property's backing field; this DataMember marking matters only to a serializer that
    ''' reads data-contract attributes.
    ''' </summary>
    <DataMember()>
    Public Property ScannedDocuments As IList(Of YearEndConversionToScannedDocument)
End Class
