' Describes a navigation module with a name and a display order. The shared getter returns the
' list from the appointment data service in whatever order it supplies. CopyValuesTo copies ID,
' DisplayOrder and Name onto an existing instance.
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Public Class ctNavModule
    Inherits ModelBase

    Sub New()

    End Sub

    <DataMember()>
    Public Property DisplayOrder As Integer


    <DataMember()>
    Public Property Name As String

    Public Shared Function GetAllctNavModule() As List(Of ctNavModule)
        Return DataServicesFactory.GetAppointmentDataService().GetAllctNavModule()
    End Function


    Public Sub CopyValuesTo(ByRef Target As ctNavModule)
        With Target
            .ID = Me.ID
            .DisplayOrder = Me.DisplayOrder
            .Name = Me.Name
        End With

    End Sub

End Class
