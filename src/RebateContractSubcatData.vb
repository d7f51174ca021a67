' Serializable record linking a rebate contract ID and its start and end dates to one food
' subcategory. It also offers a shared lookup that returns all such records for a subcategory from
' the food data service. Each property is an Overridable wrapper over a private field, so a
' subclass can replace its behaviour.
Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class RebateContractSubcatData

    Private _ContractId As String
    ''' <summary>
    ''' Non-nullable DateTime values, so an unset date reads as DateTime.MinValue rather than
    ''' Nothing.
    ''' </summary>
    Private _ContractStartDate As DateTime
    Private _ContractEndDate As DateTime
    Private _FoodSubcategoryID As Integer
    
    <DataMember()>
    Public Overridable Property ContractId As String
        Get
            Return _ContractId
        End Get
        Set(value As String)
            _ContractId = Value
        End Set
    End Property
    
    <DataMember()>
    Public Overridable Property ContractStartDate As DateTime
        Get
            Return _ContractStartDate
        End Get
        Set(value As DateTime)
            _ContractStartDate = Value
        End Set
    End Property
    
    <DataMember()>
    Public Overridable Property ContractEndDate As DateTime
        Get
            Return _ContractEndDate
        End Get
        Set(value As DateTime)
            _ContractEndDate = Value
        End Set
    End Property
    
    <DataMember()>
    Public Overridable Property FoodSubcategoryID As Integer
        Get
            Return _FoodSubcategoryID
        End Get
        Set(value As Integer)
            _FoodSubcategoryID = Value
        End Set
    End Property
    

    ''' <summary>
    ''' Shared, so no instance is needed. It passes the ID straight through and returns the
    ''' service's list as given.
    ''' </summary>
    Public Shared Function SearchRebateContractsForSubcategory(ByVal FoodSubcategoryID As Integer) As List(Of RebateContractSubcatData)
        Return DataServicesFactory.GetFoodDataService().SearchRebateContractsForSubcategory(FoodSubcategoryID)
    End Function
    
End Class
