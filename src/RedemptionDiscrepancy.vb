Public Class RedemptionDiscrepancy

#Region " Properties "

    <Runtime.Serialization.DataMember()>
    Public Property ParticipationMonthID As Integer
    <Runtime.Serialization.DataMember()>
    Public Property ParticipationMonth As ParticipationMonth
    <Runtime.Serialization.DataMember()>
    Public Property FamilyWicID As String
    <Runtime.Serialization.DataMember()>
    Public Property MockParticipantID As Integer?
    <Runtime.Serialization.DataMember()>
    Public Property FamilyID As Integer?
    <Runtime.Serialization.DataMember()>
    Public Property ParentGuardianName As String
    <Runtime.Serialization.DataMember()>
    Public Property DiscrepancyReason As String

#End Region

#Region " Constructors "
    Public Sub New(FamilyWicID As String, ParticipationMonthID As Integer, DiscrepancyReason As String)
        Me.FamilyWicID = FamilyWicID
        Me.ParticipationMonthID = ParticipationMonthID
        Me.DiscrepancyReason = DiscrepancyReason
    End Sub
    Public Sub New()
        ' Used for deserialization
    End Sub

    ''' <summary>
    ''' Paging and sorting go straight through to the food data service. Rows come back as search objects,
    ''' not as instances of this class.
    ''' </summary>
    Public Shared Function GetEBTRedemptionDiscrepancies(IncludeDismissed As Boolean, TakeThisMany As Integer, SkipThisMany As Integer, sortFields As List(Of SortDescription), filter As EBTRedemptionDiscrepancySearchObject) As List(Of EBTRedemptionDiscrepancySearchObject)
        Return DataServicesFactory.GetFoodDataService().GetEBTRedemptionDiscrepancies(IncludeDismissed, TakeThisMany, SkipThisMany, sortFields, filter)
    End Function
    ''' <summary>
    ''' Pass the same IncludeDismissed and filter as the page lookup, or the total will not agree
    ''' with the pages it is meant to count.
    ''' </summary>
    Public Shared Function GetEBTRedemptionDiscrepancyCount(IncludeDismissed As Boolean, filter As EBTRedemptionDiscrepancySearchObject) As Integer
        Return DataServicesFactory.GetFoodDataService().GetEBTRedemptionDiscrepancyCount(IncludeDismissed, filter)
    End Function

    ''' <summary>
    ''' Unlike the lookups, this writes (through the same food data service), and the result is that
    ''' service's own success flag.
    ''' </summary>
    Public Shared Function SaveDismissals(List As List(Of Integer)) As Boolean
        Return DataServicesFactory.GetFoodDataService().SaveEBTRedemptionDiscrepancyDismissals(List)
    End Function

#End Region
End Class
