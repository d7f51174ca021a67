''' <summary>
''' Thin facade over the family data service. Each method gets a fresh IFamilyDataService from
''' DataServicesFactory and forwards its arguments unchanged. It returns the service's result: a
''' Boolean for the clinic transfer, the family transfer of individuals and the soft delete of a
''' participation month, or the Family from GetFamily. The class holds no state, so the order of
''' calls is up to the caller.
''' </summary>
Public Class ParticipantTransfer

    Public Function TransferClinic(FamilyID As Integer, OldClinicID As Integer, NewClinicID As Integer, CommentThreadID As Integer?) As Boolean
        Dim Service As IFamilyDataService
        Service = DataServicesFactory.GetFamilyDataservice
        Return Service.TransferClinic(FamilyID, OldClinicID, NewClinicID, CommentThreadID)
    End Function

    Public Function TransferFamily(IndividualIDs As IList(Of Integer), OldFamilyID As Integer, NewFamilyID As Integer, CommentThreadID As Integer?) As Boolean
        Dim Service As IFamilyDataService
        Service = DataServicesFactory.GetFamilyDataservice
        Return Service.TransferFamily(IndividualIDs, OldFamilyID, NewFamilyID, CommentThreadID)
    End Function

    Public Function SoftDeleteParticipationDuringTransfer(listOfIndividualIDs As List(Of Integer), ParticipationMonthID As Integer) As Boolean
        Dim Service As IFamilyDataService
        Service = DataServicesFactory.GetFamilyDataservice
        Return Service.SoftDeleteParticipationDuringTransfer(listOfIndividualIDs, ParticipationMonthID)
    End Function

    Public Function GetFamily(FamilyID As Integer) As Family
        Dim Service As IFamilyDataService
        Service = DataServicesFactory.GetFamilyDataservice
        Dim _family = Service.GetFamily(FamilyID)
        Return _family
    End Function

End Class
