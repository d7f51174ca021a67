' Redemption percentage recorded for a food category on a calculation date, with Purchased and
' Issued amounts carried alongside. The shared lookup fetches a list of these for a given date
' from the finance data service.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class ObligationEbtRedemptionPercentage
    Inherits ModelBase

    <DataMember()> _
    Public Property CalculationDate() As Date
        Get
            Return _CalculationDate
        End Get
        Set(ByVal value As Date)
            _CalculationDate = value
        End Set
    End Property
    Private _CalculationDate As Date

    <DataMember()> _
    Public Property FoodCategoryID() As Integer
        Get
            Return _FoodCategoryID
        End Get
        Set(ByVal value As Integer)
            _FoodCategoryID = value
        End Set
    End Property
    Private _FoodCategoryID As Integer

    <DataMember()> _
    Public Property RedemptionPercentage() As Decimal
        Get
            Return _RedemptionPercentage
        End Get
        Set(ByVal value As Decimal)
            _RedemptionPercentage = value
        End Set
    End Property
    Private _RedemptionPercentage As Decimal

    ''' <summary>
    ''' Purchased and Issued have no DataMember attribute. Under the DataContract serializer they
    ''' are therefore not sent with the object, unlike the three properties above.
    ''' </summary>
    Public Property Purchased() As Decimal

    Public Property Issued() As Decimal

#Region "Methods"

    ''' <summary>
    ''' Passes the date unchanged to the data service and returns its list as is; nothing here
    ''' filters or orders the results.
    ''' </summary>
    Public Shared Function GetLatestByDate(calculationDate As DateTime) As List(Of ObligationEbtRedemptionPercentage)

        ' Return the object
        Return DataServicesFactory.GetFinanceDataService().GetLatestObligationEbtRedemptionPercentageByDate(calculationDate)

    End Function

#End Region

End Class
