' An NTE rule for an optional food instrument type that names its rule set by ID and holds a
' default NTE and calculation dates. The rule set object is fetched lazily through
' NTERule.GetNteRule and then cached.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NTEFoodInstrumentTypeRule
    Inherits ModelBase

    Private m_NteRuleSet As NTERule

#Region " Properties "

    <DataMember()> Public Property FoodInstrumentTypeID As Integer?

    <DataMember()> Public Property NTERuleSetID As Integer

    <DataMember()> Public Property DefaultNTE As Decimal

    <DataMember()> Public Property NextCalculationDate As Date

    <DataMember()> Public Property LastCalculationDate As Date

    ''' <summary>
    ''' Not a DataMember, so it is not carried through serialization.
    ''' </summary>
    Public Property IsTemporaryMARRule As Boolean

    Public Property NteRuleSet() As NTERule
        Get
            If (m_NteRuleSet Is Nothing) Then
                m_NteRuleSet = NTERule.GetNteRule(Me.NTERuleSetID)
            End If
            Return m_NteRuleSet
        End Get
        Set(value As NTERule)
            Me.m_NteRuleSet = value
            Me.NTERuleSetID = value.ID
        End Set
    End Property

#End Region

End Class
