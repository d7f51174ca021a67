Imports Tormevo.Framework

''' <summary> Parameters used when searching for PriceSurveys. </summary>
Public Class PriceSurveySearch
    Inherits ModelBase

    Public Property VendorID As Integer
    ''' <summary>
    ''' Date is a value type, so a range bound that is never set holds Date.MinValue, not
    ''' Nothing.
    ''' </summary>
    Public Property SurveyDateFrom As Date
    Public Property EffectiveDateFrom As Date
    Public Property SurveyDateTo As Date
    Public Property EffectiveDateTo As Date
    Public Property PriceSurveyStatusDisplayValue As Integer
    Public Property UploadFilename As String

    ''' <summary> Days since last Food Basket Analysis performed for the Vendor. </summary>
    Public Property DaysSinceLastFoodBasketAnalysis As Integer

    ''' <summary> Days since last Price Survey submittal. </summary>
    Public Property DaysSinceLastPriceSurveySubmittal As Integer

    ''' <summary> The VendorAuthorizationStatusId to filter on.  Only applied if greater than 0. </summary>
    Public Property VendorAuthorizationStatusId As Integer
    ''' <summary>
    ''' No list is created by default, so this is Nothing until a caller assigns one.
    ''' </summary>
    Public Property LocalAgencyIds As List(Of Integer)
    Public Property PeerGroupId As Integer
    Public Property StoreTypeId As Integer
    Public Property VendorWicId As String
End Class
