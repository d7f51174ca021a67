Imports System.Runtime.Serialization

''' <summary>
''' A risk code as it applies to one WIC category, from its effective date up to its expiration
''' date (Nothing for no end). Like RiskFactor it travels by IDs: the risk code and the
''' category's thresholds for the code are looked up again from the cached lists.
''' </summary>
<Serializable()>
<DataContract()>
Public Class WICCategoryRiskCode
    Inherits ModelBase

    <DataMember()>
    Public Property WICCategoryID As Integer

    <DataMember()>
    Public Property RiskCodeID As Integer

    <DataMember()>
    Public Property EffectiveDate As Date

    <DataMember()>
    Public Property ExpirationDate As Date?

    Private m_RiskCode As RiskCode
    Public ReadOnly Property RiskCode As RiskCode
        Get
            ' Same rule as RiskFactor.RiskCode: ID 0 gives Nothing, and Single throws unless
            ' exactly one cached risk code has the ID.
            If m_RiskCode Is Nothing AndAlso RiskCodeID <> 0 Then
                m_RiskCode = RiskCode.RiskCodes.Single(Function(_Item) _Item.ID = RiskCodeID)
            End If
            Return m_RiskCode
        End Get
    End Property

    ''' <summary>
    ''' The cached risk factors of this category and code: each holds the assignment and
    ''' high-risk thresholds of one risk age category, with the date they take effect.
    ''' </summary>
    Public ReadOnly Property RiskCodeThresholds As IEnumerable(Of RiskFactor)
        Get
            Return RiskFactor.RiskFactors.Where(Function(_RF) _RF.WICCategoryID = WICCategoryID AndAlso _RF.RiskCodeID = RiskCodeID)
        End Get
    End Property

End Class
