' Gives four numbered level types one shared shape: name, code, display order and an enabled flag.
' Each concrete class follows the same pattern. It reads its full list from Cache with argument 0,
' filters that list in memory for enabled entries, and fetches a single item by ID from the same
' Cache call. Saving goes through the finance data service, and the returned ID is copied back
' onto the instance.
Imports System.Runtime.Serialization

<DataContract()>
Public MustInherit Class Level
    Inherits ModelBase

#Region "Class Properties"
    <DataMember()>
    Public Overridable Property Name As String

    <DataMember()>
    Public Overridable Property Code As String

    <DataMember()>
    Public Overridable Property DisplayOrder As Integer

    <DataMember()>
    Public Overridable Property IsEnabled As Boolean

#End Region
End Class

Public Class Level4
    Inherits Level

#Region "Methods"
    Sub Save()
        ' Only the ID is taken from the Level4 the service returns. Any other field the service
        ' changed is not copied onto this instance.
        ID = AddorUpdateLevel4(Me).ID
    End Sub
#End Region

#Region "Class Methods"
    Public Shared Function GetAllLevel4() As List(Of Level4)
        Dim listAll = Cache.RetrieveList(Of Level4)(0)
        ' The identity Select followed by ToList builds a new list, so callers can add or remove
        ' items without touching the list Cache returned. The Level4 objects in it are the same
        ' references.
        Return listAll.Select(Function(_L) _L).ToList
    End Function

    Public Shared Function GetEnabledLevel4() As List(Of Level4)
        Dim listAll = GetAllLevel4()
        ' Only IsEnabled is applied. DisplayOrder is not used, so the order is whatever the cached
        ' list holds.
        Dim listEnabled = listAll.Where(Function(L) L.IsEnabled).ToList
        Return listEnabled
    End Function

    Public Shared Function AddorUpdateLevel4(level4 As Level4) As Level4
        Dim fs = DataServicesFactory.GetFinanceDataService()
        Return fs.AddorUpdateLevel4(level4)
    End Function

    Public Shared Function GetLevelbyID(id As Integer) As Level4
        ' Uses the same Cache argument 0 as GetAllLevel4, so it sees the same set of Level4 items
        ' as the list methods.
        Return Cache.RetrieveFromList(Of Level4)(0, id)
    End Function
#End Region
End Class

''' <summary>
''' Same pattern as Level4, with Level3 types and the AddorUpdateLevel3 service call.
''' </summary>
Public Class Level3
    Inherits Level
#Region "Methods"
    Sub Save()
        ID = AddorUpdateLevel3(Me).ID
    End Sub
#End Region

#Region "Class Methods"
    Public Shared Function GetAllLevel3() As List(Of Level3)
        Dim listAll = Cache.RetrieveList(Of Level3)(0)
        Return listAll.Select(Function(_L) _L).ToList
    End Function

    Public Shared Function GetEnabledLevel3() As List(Of Level3)
        Dim listAll = GetAllLevel3()
        Dim listEnabled = listAll.Where(Function(L) L.IsEnabled).ToList
        Return listEnabled
    End Function

    Public Shared Function AddorUpdateLevel3(level3 As Level3) As Level3
        Dim fs = DataServicesFactory.GetFinanceDataService()
        Return fs.AddorUpdateLevel3(level3)
    End Function

    Public Shared Function GetLevelbyID(id As Integer) As Level3
        Return Cache.RetrieveFromList(Of Level3)(0, id)
    End Function
#End Region
End Class

''' <summary>
''' Same pattern as Level4, with Level2 types and the AddorUpdateLevel2 service call.
''' </summary>
Public Class Level2
    Inherits Level
#Region "Methods"
    Sub Save()
        ID = AddorUpdateLevel2(Me).ID
    End Sub
#End Region

#Region "Class Methods"
    Public Shared Function GetAllLevel2() As List(Of Level2)
        Dim listAll = Cache.RetrieveList(Of Level2)(0)
        Return listAll.Select(Function(_L) _L).ToList
    End Function

    Public Shared Function GetEnabledLevel2() As List(Of Level2)
        Dim listAll = GetAllLevel2()
        Dim listEnabled = listAll.Where(Function(L) L.IsEnabled).ToList
        Return listEnabled
    End Function

    Public Shared Function AddorUpdateLevel2(level2 As Level2) As Level2
        Dim fs = DataServicesFactory.GetFinanceDataService()
        Return fs.AddorUpdateLevel2(level2)
    End Function

    Public Shared Function GetLevelbyID(id As Integer) As Level2
        Return Cache.RetrieveFromList(Of Level2)(0, id)
    End Function
#End Region
End Class

''' <summary>
''' Same pattern as Level4, with Level1 types and the AddorUpdateLevel1 service call.
''' </summary>
Public Class Level1
    Inherits Level
#Region "Methods"
    Sub Save()
        ' As in the other levels, only the returned ID is written back. With ID 0 before the call,
        ' the instance gains whatever ID the service's returned Level1 carries.
        ID = AddorUpdateLevel1(Me).ID
    End Sub
#End Region

#Region "Class Methods"
    Public Shared Function GetAllLevel1() As List(Of Level1)
        Dim listAll = Cache.RetrieveList(Of Level1)(0)
        Return listAll.Select(Function(_L1) _L1).ToList
    End Function
    Public Shared Function GetEnabledLevel1() As List(Of Level1)
        Dim listAll = GetAllLevel1()
        Dim listEnabled = listAll.Where(Function(L) L.IsEnabled).ToList
        Return listEnabled
    End Function

    Public Shared Function AddorUpdateLevel1(level1 As Level1) As Level1
        Dim fs = DataServicesFactory.GetFinanceDataService()
        Return fs.AddorUpdateLevel1(level1)
    End Function

    Public Shared Function GetLevelbyID(id As Integer) As Level1
        Return Cache.RetrieveFromList(Of Level1)(0, id)
    End Function
#End Region
End Class
