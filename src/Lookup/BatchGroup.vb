' Lookup entry for batch groups with a visibility flag. GetName and GetIsVisible search the cached
' Configuration.Current.BatchGroups list by enum ID. GetBatchGroup instead fetches a group from
' the common data service. UpdateBatchGroup saves the group through that service and then requests
' a refresh of the ctBatchGroup lookup.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()>
    <DataContract()>
    Public Class BatchGroup
        Inherits LookupBase

#Region "Properties"

        <DataMember()>
        Public Property IsVisible As Boolean
            Get
                Return _IsVisible
            End Get
            Set(value As Boolean)
                _IsVisible = value
            End Set
        End Property
        Private _IsVisible As Boolean

#End Region

#Region "Methods"
        Public Shared Function GetBatchGroup(ByVal restartableProcId As Integer) As BatchGroup
            Return DataServicesFactory.GetCommonDataservice().GetBatchGroup(restartableProcId)
        End Function
        Public Shared Function GetIsVisible(ByVal restartableProcId As BatchGroups) As Boolean
            ' FirstOrDefault returns False when no group has the ID, so an unknown group reads as
            ' not visible.
            Return Configuration.Current.BatchGroups.Where(Function(rProc) rProc.ID = restartableProcId).Select(
                Function(rProc) rProc.IsVisible).FirstOrDefault
        End Function
        Public Shared Function GetName(ByVal batchGroupID As BatchGroups) As String
            ' Returns Nothing when no group has the given ID.
            Return Configuration.Current.BatchGroups.Where(Function(c) c.ID = batchGroupID).Select(
                    Function(c) c.Name).FirstOrDefault
        End Function
        Public Function UpdateBatchGroup() As Integer
            Dim retID As Integer
            retID = DataServicesFactory.GetCommonDataservice.AddOrUpdateBatchGroup(Me)
            ' The refresh is requested only after the save call returns. The method then returns
            ' the ID that AddOrUpdateBatchGroup produced.
            Configuration.Current.RequestRefreshLookup("ctBatchGroup")
            Return retID
        End Function
#End Region

    End Class
End Namespace
