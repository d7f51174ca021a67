' Carries the inputs of a farmers market redemption transaction request: family, individual,
' vendor, participation month, EBA number ID and redemption period. These properties have no
' DataMember attribute, so data contract serialization does not write them.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
   Public Class FarmersMarketEBTRedemptionTransactionRequest
       Inherits ModelBase

#Region "Model Properties"
       Public Property FamilyID As Integer?
       Public Property IndividualID As Integer?
       Public Property FarmersMarketVendorID As Integer?
       Public Property ParticipationMonthID As Integer?
       Public Property FarmersMarketEBANumberID As Integer
       Public Property FarmersMarketRedemptionPeriodID As Integer
#End Region

#Region "Constuctors/Destructors"

       Public Sub New()
           MyBase.New()

       End Sub

       ''' <summary>
       ''' Leaves FarmersMarketRedemptionPeriodID at 0. Because its arguments are not nullable, the
       ''' four nullable properties are never Nothing after this constructor runs.
       ''' </summary>
       Public Sub New(familyID As Integer, individualID As Integer, farmersMarketVendorID As Integer, participationMonthID As Integer, eBANumberID As Integer)
           Me.FamilyID = familyID
           Me.IndividualID = individualID
           Me.FarmersMarketVendorID = farmersMarketVendorID
           Me.ParticipationMonthID = participationMonthID
           Me.FarmersMarketEBANumberID = eBANumberID
       End Sub

#End Region

   End Class
