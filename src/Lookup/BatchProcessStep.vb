' Lookup entry for batch process steps, with a shared helper that finds a step's name by enum ID.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()>
    <DataContract()>
    Public Class BatchProcessStep
        Inherits LookupBase

#Region "Methods"
        Public Shared Function GetName(ByVal batchProcessStepID As BatchProcessSteps) As String
            ' Unlike BatchGroup.GetName, Single throws when no step, or more than one, has the ID.
            Return Configuration.Current.BatchProcessSteps.Where(Function(c) c.ID = batchProcessStepID).Select(
                Function(c) c.Name).Single
        End Function
#End Region

    End Class
End Namespace
