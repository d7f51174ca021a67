' Records a transfer log for one individual, with an optional certification ID, an optional
' comment thread ID and an out-of-state flag. Reads and writes go through the family data service,
' while CheckCertification asks the certification data service whether the individual is
' certified.
Imports System.Runtime.Serialization

<DataContract()>
Public Class TransferLogVOC
    Inherits ModelBase

    <DataMember> Public Property IndividualID() As Integer
    <DataMember> Public Property CertificationID() As Nullable(Of Integer)
    <DataMember> Public Property IsTransferOutOfState() As Boolean
    <DataMember> Public Property CommentThreadID() As Nullable(Of Integer)

    ''' <summary>
    ''' The object returned by the shared method is not read here, so any ID it carries is not
    ''' copied onto this instance.
    ''' </summary>
    Public Sub Save()
        AddorUpdateTransferLogVOC(Me)
    End Sub

    Public Shared Function AddorUpdateTransferLogVOC(ByVal TransferLogVOC As TransferLogVOC) As TransferLogVOC
        Return DataServicesFactory.GetFamilyDataservice().AddorUpdateTransferLogVOC(TransferLogVOC)
    End Function

    Public Shared Function GetTransferLogVOC(ByVal IndividualID As Integer) As TransferLogVOC
        Return DataServicesFactory.GetFamilyDataservice().GetTransferLogVOC(IndividualID)
    End Function

    Public Shared Function GetTransferLogVOCByID(ByVal ID As Integer) As TransferLogVOC
        Return DataServicesFactory.GetFamilyDataservice().GetTransferLogVOCByID(ID)
    End Function

    Public Shared Function CheckCertification(ByVal IndividualID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().IsIndividualCertified(IndividualID)
    End Function
End Class
