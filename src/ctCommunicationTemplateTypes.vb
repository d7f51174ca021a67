' Names a communication template type. The shared getter returns the full list from the
' appointment data service, and CopyValuesTo copies ID and Name onto a given instance, which must
' not be Nothing.
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Public Class ctCommunicationTemplateTypes
    Inherits ModelBase

    Sub New()

    End Sub

    <DataMember()>
    Public Property Name As String

    Public Shared Function GetctCommunicationTemplateTypes() As List(Of ctCommunicationTemplateTypes)
        Return DataServicesFactory.GetAppointmentDataService().GetctCommunicationTemplateTypes()
    End Function

    Public Sub CopyValuesTo(ByRef Target As ctCommunicationTemplateTypes)
        With Target
            .ID = Me.ID
            .Name = Me.Name
        End With

    End Sub

End Class
