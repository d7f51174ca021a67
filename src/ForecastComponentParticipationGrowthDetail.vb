''' <summary>
''' Holds one WIC category's growth rate for a participation growth component. GrowthRate is divided
''' by 12 per elapsed month, and Participation is not a serialized member.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class ForecastComponentParticipationGrowthDetail
    Inherits ModelBase
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property ForecastComponentParticipationGrowthID As Integer

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property WICCategoryID As Integer

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property GrowthRate As Decimal

    Public Property Participation As Integer
End Class
