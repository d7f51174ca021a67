' Holds one EDD entry for a pregnancy. Both shared methods pass straight through to the
' certification data service: one lists a pregnancy's entries, and the other adds an entry from
' the given EDD and LatestEDD.
Imports System.Runtime.Serialization

<DataContract()>
Public Class EDDHistory
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property PregnancyID As Integer

    <DataMember()>
    Public Property EDD As DateTime
#End Region

#Region "Methods"
    Public Shared Function GetEDDHistory(PregnancyID As Integer) As IList(Of EDDHistory)
        Dim svc As Model.ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return svc.GetEDDHistory(PregnancyID)
    End Function

    Public Shared Sub AddEDDhistory(PregnancyID As Integer, EDD As DateTime, LatestEDD As DateTime)
        Dim svc As Model.ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        svc.AddEDDHistory(PregnancyID, EDD, LatestEDD)
    End Sub

#End Region

End Class
