' Links a family and/or an individual to a farmers market account number, and reads or saves such
' links through the food data service. FamilyID and IndividualID are nullable, so a record can
' carry one without the other. Both shared methods pass their arguments through unchanged, leaving
' filtering and persistence to the service.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization

<DataContract()>
Public Class FarmersMarketEBANumber
    Inherits ModelBase
#Region "Model Properties"
    <DataMember()>
    Public Property FamilyID As Integer?
    <DataMember()>
    Public Property IndividualID As Integer?
    <DataMember()>
    Public Property FMNPAccountNumber As String

#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(FamilyID As Integer?, IndividualID As Integer?, FMNPAccountNumber As String)
        ' Parameters share the property names, and VB names ignore case, so the Me qualifier is
        ' what makes each line set the property instead of assigning the parameter to itself.
        Me.FamilyID = FamilyID
        Me.IndividualID = IndividualID
        Me.FMNPAccountNumber = FMNPAccountNumber
    End Sub
#End Region

#Region "Get EBA data"
    ''' <summary>
    ''' All four filters go to the service unchanged, and the service decides how Nothing values
    ''' narrow the query.
    ''' </summary>
    Public Shared Function GetFarmersMarketEBANumber(ID As Integer?, FamilyID As Integer?, IndividualID As Integer?, FMNPAccountNumber As String) As List(Of FarmersMarketEBANumber)
        Dim FarmersMarketEBANumberList As List(Of FarmersMarketEBANumber) = DataServicesFactory.GetFoodDataService().GetFarmersMarketEBANumber(ID, FamilyID, IndividualID, FMNPAccountNumber)
        Return FarmersMarketEBANumberList
    End Function

    Public Shared Function SaveFarmersMarketEBANumber(fmEBANumber As FarmersMarketEBANumber) As Boolean
        Dim success As Boolean = False
        success = DataServicesFactory.GetFoodDataService().SaveFarmersMarketEBANumber(fmEBANumber)
        Return success
    End Function
#End Region
End Class
