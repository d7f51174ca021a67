' Data-contract pair linking an investigation ID to a subtask ID.
Imports System.Runtime.Serialization

<DataContract()>
Public Class InvestigationToSubTask

#Region "Properties"
  <DataMember()>
  Public Property InvestigationID As Integer
  <DataMember()>
  Public Property SubTaskID As Integer

#End Region
End Class
