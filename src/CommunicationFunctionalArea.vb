' Serializable data contract model that adds a name and a mail-merge model string to ModelBase.
' Its shared functions fetch instances through the appointment data service, and CopyValuesTo
' writes this instance's fields onto another one.
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class CommunicationFunctionalArea
    Inherits ModelBase
#Region " Properties "

    <DataMember()>
    Public Property Name() As String

    <DataMember()>
    Public Property MailMergeModel() As String

    ''' <summary>
    ''' Returns a single area, not a list, for the given ID, as the appointment data service
    ''' resolves it.
    ''' </summary>
    Public Shared Function GetAllCommunicationFunctionalAreasByFunctionalAreaID(ByVal _CommunicationFunctionalAreaID As Integer) As CommunicationFunctionalArea
        Return (DataServicesFactory.GetAppointmentDataService().GetAllCommunicationFunctionalAreasByFunctionalAreaID(_CommunicationFunctionalAreaID))
    End Function

    Public Shared Function GetAllCommunicationFunctionalAreas() As List(Of CommunicationFunctionalArea)
        Return (DataServicesFactory.GetAppointmentDataService().GetAllCommunicationFunctionalAreas())
    End Function

    Public Sub CopyValuesTo(ByRef Target As CommunicationFunctionalArea)
        With Target
            .ID = ID
            .Name = Name
            .MailMergeModel = MailMergeModel

        End With
    End Sub

#End Region
End Class
