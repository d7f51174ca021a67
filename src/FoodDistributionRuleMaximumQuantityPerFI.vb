' Pairs a food distribution rule with an optional maximum quantity per FI. Each is kept as an ID
' plus a lookup object resolved lazily from the configuration. The shared overload taking a rule
' and a quantity finds or creates the quantity lookup, then asks the food data service to add or
' get the pairing. The overload taking an ID reads only the configuration's list. AddOrUpdate
' saves the instance through the food data service.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class FoodDistributionRuleMaximumQuantityPerFI
    Inherits ModelBase

#Region " Properties "

    Private _FoodDistributionRuleID As Integer
    <DataMember()> _
    Public Property FoodDistributionRuleID() As Integer
        Get
            Return _FoodDistributionRuleID
        End Get
        Set(ByVal Value As Integer)
            _FoodDistributionRuleID = Value
        End Set
    End Property

    Private _MaximumQuantityPerFIID As Integer?
    <DataMember()> _
    Public Property MaximumQuantityPerFIID() As Integer?
        Get
            Return _MaximumQuantityPerFIID
        End Get
        Set(ByVal Value As Integer?)
            _MaximumQuantityPerFIID = Value
        End Set
    End Property

#End Region

#Region " Object Members "

    Private m_FoodDistributionRule As Lookup.FoodDistributionRule
    Public Property FoodDistributionRule As Lookup.FoodDistributionRule
        Get
            ' The cache is filled only when it is empty, so it is not refreshed if
            ' FoodDistributionRuleID is changed directly. An unknown ID gives Nothing, and the
            ' lookup is tried again on the next get.
            If m_FoodDistributionRule Is Nothing Then
                m_FoodDistributionRule = Configuration.Current.FoodDistributionRules.Where(Function(_Item) _Item.ID = FoodDistributionRuleID).FirstOrDefault
            End If
            Return m_FoodDistributionRule
        End Get
        Set(ByVal value As Lookup.FoodDistributionRule)
            ' Setting Nothing does nothing. Setting a rule stores its ID and clears the cache so
            ' the next get looks the rule up again.
            If value IsNot Nothing Then
                FoodDistributionRuleID = value.ID
                m_FoodDistributionRule = Nothing
            End If
        End Set
    End Property

    Private m_MaximumQuantityPerFI As Lookup.MaximumQuantityPerFI
    Public Property MaximumQuantityPerFI As Lookup.MaximumQuantityPerFI
        Get
            If m_MaximumQuantityPerFI Is Nothing Then
                ' Without an ID the result is Nothing and no search is made.
                m_MaximumQuantityPerFI = If(MaximumQuantityPerFIID.HasValue, Configuration.Current.MaximumQuantityPerFIs.Where(Function(_Item) _Item.ID = MaximumQuantityPerFIID).FirstOrDefault, Nothing)
            End If
            Return m_MaximumQuantityPerFI
        End Get
        Set(value As Lookup.MaximumQuantityPerFI)
            ' Nothing clears the ID, and in either case the cache is dropped so the next get
            ' resolves it again.
            If value IsNot Nothing Then
                MaximumQuantityPerFIID = value.ID
            Else
                MaximumQuantityPerFIID = Nothing
            End If
            m_MaximumQuantityPerFI = Nothing
        End Set
    End Property

#End Region

#Region " Methods "

    Public Function AddOrUpdate() As Integer
        Dim Result As Integer = DataServicesFactory.GetFoodDataService.AddOrUpdateFoodDistributionRuleMaximumQuantityPerFI(Me)
        Return Result
    End Function

#End Region

#Region " Shared Methods "

    ''' <summary>
    ''' Returns Nothing when no rule is given, and passes a Nothing ID when no quantity is given.
    ''' For example, with quantity 4 and no lookup whose MaximumQuantity is 4, the common data
    ''' service adds one. It is appended to a copy of the configuration list, which then replaces
    ''' that list so later calls find it.
    ''' </summary>
    Public Shared Function GetFoodDistributionRuleMaximumQuantityPerFI(ByVal foodDistributionRule As Lookup.FoodDistributionRule, ByVal maximumQuantityPerFI As Decimal?) As FoodDistributionRuleMaximumQuantityPerFI
        If foodDistributionRule Is Nothing Then Return Nothing
        Dim MaxID As New Nullable(Of Integer)
        If maximumQuantityPerFI.HasValue Then
            Dim MaxQuantity As Lookup.MaximumQuantityPerFI = Configuration.Current.MaximumQuantityPerFIs.Where(Function(_MaxQtys) _MaxQtys.MaximumQuantity = maximumQuantityPerFI.Value).Select(Function(_MaxQtys) _MaxQtys).FirstOrDefault
            If MaxQuantity Is Nothing Then
                Dim svc As ICommonDataService = DataServicesFactory.GetCommonDataservice()
                MaxQuantity = svc.AddMaximumQuantityPerFI(maximumQuantityPerFI.Value)
                Dim Values As New List(Of Lookup.MaximumQuantityPerFI)(Configuration.Current.MaximumQuantityPerFIs)
                Values.Add(MaxQuantity)
                Configuration.Current.MaximumQuantityPerFIs = Values
            End If
            MaxID = MaxQuantity.ID
        End If
        Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return ds.AddOrGetFoodDistributionRuleMaximumQuantityPerFI(foodDistributionRule.ID, MaxID)
    End Function

    Public Shared Function GetFoodDistributionRuleMaximumQuantityPerFI(ByVal ID As Integer) As FoodDistributionRuleMaximumQuantityPerFI
        ' Searches only the cached configuration and gives Nothing for an unknown ID.
        Return Configuration.Current.FoodDistributionRuleMaximumQuantityPerFIs.Where(Function(_i) _i.ID = ID).FirstOrDefault
    End Function

#End Region

End Class
