' Defines a serializable record of four level description strings plus an expense flag, stored and
' fetched through the finance data service that DataServicesFactory hands out on each call. Save
' is the instance entry point and delegates to the shared AddorUpdateLevelDescription.
Imports System.Runtime.Serialization

<DataContract()>
Public Class LevelDescription
    Inherits ModelBase

    <DataMember()>
    Public Overridable Property Level1Description() As String


    <DataMember()>
    Public Overridable Property Level2Description() As String


    <DataMember()>
    Public Overridable Property Level3Description() As String


    <DataMember()>
    Public Overridable Property Level4Description() As String

    <DataMember()>
    Public Overridable Property IsExpense() As Boolean

    Public Sub Save()
        AddorUpdateLevelDescription(Me)
    End Sub
    ''' <summary>
    ''' Passes IsExpense straight to the service and returns its result unchanged, including
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetFirstLevelDescription(ByVal IsExpense As Boolean) As LevelDescription
        Dim dataSrv As IFinanceDataService = DataServicesFactory.GetFinanceDataService()

        Return dataSrv.GetFirstLevelDescription(IsExpense)
    End Function
    Public Shared Function AddorUpdateLevelDescription(ByVal levelDescription As LevelDescription) As LevelDescription
        Dim dataSrv As IFinanceDataService = DataServicesFactory.GetFinanceDataService()

        Return dataSrv.AddorUpdateLevelDescription(levelDescription)
    End Function
End Class
