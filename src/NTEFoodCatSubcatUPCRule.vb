' An NTE rule keyed by an optional food category, subcategory and UPC, which points to a rule set
' by NTERuleSetID and carries a default NTE and its calculation dates. Shared methods pass single
' rules or lists to the food data service to save, look up and delete them. The delete and
' UPC-dictionary methods skip the service call when given empty input. The rule set object is
' loaded lazily from its ID and cached on each instance.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NTEFoodCatSubcatUPCRule
    Inherits ModelBase

    ''' <summary>
    ''' Cache behind NteRuleSet. It stays Nothing until the first read or assignment and is not
    ''' serialized, so a deserialized rule reloads it from NTERuleSetID.
    ''' </summary>
    Private m_NteRuleSet As NTERule

#Region " Properties "

    <DataMember()> Public Property FoodCategoryID As Integer?

    <DataMember()> Public Property FoodSubcategoryID As Integer?

    <DataMember()> Public Property UPCID As Integer?

    <DataMember()> Public Property NTERuleSetID As Integer

    <DataMember()> Public Property DefaultNTE As Decimal

    <DataMember()> Public Property NextCalculationDate As Date

    <DataMember()> Public Property LastCalculationDate As Date

    ''' <summary>
    ''' Has no DataMember, so the data contract serializer leaves it out, and it reads False on the
    ''' receiving side.
    ''' </summary>
    Public Property IsTemporaryMARRule As Boolean

    Public Property NteRuleSet() As NTERule
        Get
            ' Only a non-empty lookup result is cached, so if GetNteRule returns Nothing, the next
            ' read queries again.
            If (m_NteRuleSet Is Nothing) Then
                m_NteRuleSet = NTERule.GetNteRule(Me.NTERuleSetID)
            End If
            Return m_NteRuleSet
        End Get
        Set(value As NTERule)
            Me.m_NteRuleSet = value
            ' Keeps NTERuleSetID matching the cached object, so the serialized ID and what the
            ' lazy getter would load agree.
            Me.NTERuleSetID = value.ID
        End Set
    End Property

#End Region

#Region " Methods "

    Public Shared Function AddOrUpdate(ByVal rules As List(Of NTEFoodCatSubcatUPCRule)) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService().AddOrUpdateNteUpcRules(rules)
    End Function

    Public Shared Function GetDefault() As NTEFoodCatSubcatUPCRule
        Return DataServicesFactory.GetFoodDataService().GetNteUpcDefaultRule()
    End Function

    Public Shared Function GetCategoryRules() As List(Of NTEFoodCatSubcatUPCRule)
        Return DataServicesFactory.GetFoodDataService().GetNteUpcCategoryRules()
    End Function

    Public Shared Function GetSubcategoryRules(ByVal categoryID As Integer) As List(Of NTEFoodCatSubcatUPCRule)
        Return DataServicesFactory.GetFoodDataService().GetNteUpcSubcategoryRules(categoryID)
    End Function

    Public Shared Function GetByUPCIDs(ByVal UPCIDs As List(Of Integer)) As List(Of NTEFoodCatSubcatUPCRule)
        Return DataServicesFactory.GetFoodDataService().GetNteUpcRulesByUpcID(UPCIDs)
    End Function

    ''' <summary>
    ''' Delete the NTE Food Category/Subcategory/UPC override
    ''' </summary>
    ''' <param name="rule">The NTEFoodCatSubcatUPCRule to delete</param>
    ''' <remarks>NOT A MEMBER FUNCTION</remarks>
    Public Shared Sub Delete(ByVal rule As NTEFoodCatSubcatUPCRule)
        ' A Nothing rule is ignored without contacting the service.
        If (rule IsNot Nothing) Then
            DataServicesFactory.GetFoodDataService().DeleteNteUpcRule(rule)
        End If
    End Sub

    Public Shared Sub DeleteMany(ByVal rules As List(Of NTEFoodCatSubcatUPCRule))
        ' A missing or empty list makes no service call at all.
        If ((rules IsNot Nothing) AndAlso (rules.Count > 0)) Then
            DataServicesFactory.GetFoodDataService().DeleteNteUpcRules(rules)
        End If
    End Sub

    Public Shared Function GetRulesByUpcIDs(ByVal upcIDs As List(Of Integer)) As Dictionary(Of Integer, NTEFoodCatSubcatUPCRule)
        ' Missing or empty input returns Nothing rather than an empty dictionary, so callers must
        ' check before indexing.
        If ((upcIDs Is Nothing) OrElse (upcIDs.Count = 0)) Then
            Return Nothing
        End If
        Return DataServicesFactory.GetFoodDataService().GetNteRulesByUpcIDs(upcIDs)
    End Function


#End Region

End Class
