' Extends LookupBase with three integer IDs and offers a shared name lookup over the configured
' batch-process list.
Imports Tormevo.Framework.Classes.DataClasses
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class BatchProcess
        Inherits LookupBase
        <DataMember()> Public Property SystemProcessID As Integer
        <DataMember()> Public Property BatchGroupID As Integer
        <DataMember()> Public Property BatchProcessStepID As Integer

        ''' <summary>
        ''' Matches each entry's ID against the enum value and returns Nothing if none match,
        ''' otherwise the first match's Name.
        ''' </summary>
        Public Shared Function GetName(ByVal batchProcessID As BatchProcessEnum) As String
            Return Configuration.Current.BatchProcesses.Where(Function(c As BatchProcess) c.ID = batchProcessID).Select(Function(c As BatchProcess) c.Name).FirstOrDefault
        End Function
    End Class

End Namespace
